' Test helper shared by the VB parts' tests: runs the host stand-in's command line (acad.exe's Main)
' as a user would, typing lines on standard input and acting in each dialog when it opens.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Windows.Forms

''' <summary>A dialog step: when an open form of this name (or class name) shows, act in it.</summary>
Public Class DialogStep
    Public ReadOnly FormName As String
    Public ReadOnly Action As Action(Of Form)

    Public Sub New(formName As String, action As Action(Of Form))
        Me.FormName = formName
        Me.Action = action
    End Sub
End Class

Public Class HostRun
    ''' <summary>What the command line wrote.</summary>
    Public Output As String
    ''' <summary>The copy of the drawing the run worked on (SAVE writes it).</summary>
    Public Drawing As String

    ''' <summary>
    ''' Starts acad.exe on a copy of the drawing (Nothing for a new one) with the plug-in, types the
    ''' lines, acts out the steps in order as their forms show, then types QUIT. A run that stalls
    ''' closes its forms and quits, and the test fails.
    ''' </summary>
    Public Shared Function Run(drawing As String, plugin As String, lines As String(), ParamArray steps() As DialogStep) As HostRun
        Dim result As New HostRun()
        result.Drawing = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        If drawing IsNot Nothing Then File.Copy(drawing, result.Drawing)
        Dim input As New TypedInput()
        For Each line In lines
            input.Type(line)
        Next
        Dim nextStep = 0, stalled = False
        Dim dialogs As New HashSet(Of Form)
        Dim started = DateTime.Now
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' A dialog that is still modal but hidden or no longer open is closing: wait until its ShowDialog returns.
                                   Dim open = Application.OpenForms.Cast(Of Form)().ToList()
                                   dialogs.UnionWith(open.Where(Function(x) x.Modal))
                                   dialogs.RemoveWhere(Function(x) Not x.Modal)
                                   Dim closing = dialogs.Any(Function(x) Not x.Visible OrElse Not open.Contains(x))
                                   ' Only the last form shown acts: a form under an open dialog waits for it to close.
                                   Dim f = open.LastOrDefault(Function(x) x.Visible)
                                   If nextStep < steps.Length AndAlso Not closing AndAlso f IsNot Nothing AndAlso
                                      (f.Name = steps(nextStep).FormName OrElse f.GetType().Name = steps(nextStep).FormName) Then
                                       ' Acts after this tick, so that the timer ticks on in the dialogs the action opens.
                                       Dim act = steps(nextStep).Action, form = f
                                       nextStep += 1
                                       Dim last = nextStep = steps.Length
                                       f.BeginInvoke(Sub()
                                                         act(form)
                                                         If last Then input.Type("QUIT")
                                                     End Sub)
                                       Return
                                   End If
                                   If (DateTime.Now - started).TotalSeconds > 30 AndAlso Not stalled Then
                                       stalled = True
                                       ' Closes the open dialogs from the top down, which ends their ShowDialog calls.
                                       For Each d In open.Where(Function(x) x.Modal).Reverse()
                                           d.Close()
                                       Next
                                       input.Type("QUIT")
                                   End If
                               End Sub
        If steps.Length = 0 Then input.Type("QUIT")
        ' A prompt waiting for input blocks the timer: after 45 seconds empty lines cancel it.
        Dim done As New Threading.ManualResetEvent(False)
        Dim watchdog As New Threading.Thread(Sub()
                                                 If done.WaitOne(45000) Then Return
                                                 stalled = True
                                                 For Each line In {"", "", "", "QUIT"}
                                                     input.Type(line)
                                                 Next
                                             End Sub) With {.IsBackground = True}
        watchdog.Start()
        Dim oldIn = Console.In, oldOut = Console.Out
        Dim output As New StringWriter()
        Console.SetIn(input)
        Console.SetOut(output)
        current = input
        Try
            timer.Start()
            AcadHost.CommandLine.Main(If(drawing Is Nothing, {plugin}, {result.Drawing, plugin}))
        Finally
            done.Set()
            timer.Dispose()
            Console.SetIn(oldIn)
            Console.SetOut(oldOut)
        End Try
        result.Output = output.ToString()
        Console.WriteLine(result.Output)
        If stalled Then Throw New TimeoutException("the run stalled at step " & nextStep & ": " & result.Output)
        Return result
    End Function

    Private Shared current As TypedInput

    ''' <summary>Types lines for the prompts that the next click brings (call it in a step).</summary>
    Public Shared Sub Type(ParamArray lines() As String)
        For Each line In lines
            current.Type(line)
        Next
    End Sub

    ''' <summary>The control of a form by its name.</summary>
    Public Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>In an open or save file dialog (Mono's DialogForm): types the path, then Open or Save.</summary>
    Public Shared Sub ChooseFile(dialog As Form, path As String)
        Dim controls = AllControls(dialog).ToList()
        controls.OfType(Of ComboBox)().Single(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
        controls.OfType(Of Button)().Single(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
    End Sub

    ''' <summary>Every control of a form, and theirs, depth first.</summary>
    Friend Shared Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each child In AllControls(c)
                Yield child
            Next
        Next
    End Function

    ''' <summary>The text of a message box (Mono's MessageBoxForm); its Text is the caption.</summary>
    Public Shared Function MessageText(box As Form) As String
        Return CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
    End Function

    ''' <summary>A file of the test's data, copied beside the test assembly.</summary>
    Public Shared Function Data(name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name)
    End Function

    ''' <summary>Standard input that gives each typed line once it is typed.</summary>
    Private Class TypedInput
        Inherits TextReader

        Private ReadOnly _lines As New BlockingCollection(Of String)

        Public Sub Type(line As String)
            _lines.Add(line)
        End Sub

        Public Overrides Function ReadLine() As String
            Return _lines.Take()
        End Function
    End Class
End Class
