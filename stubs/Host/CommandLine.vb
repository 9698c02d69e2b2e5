' Stand-in for the host program's command line (not the host's own code): acad.exe loads the
' plug-ins as NETLOAD does and runs each line of standard input as a command.
Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Gis.Map
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace AcadHost
    ''' <summary>
    ''' acad.exe [drawing.xml] plugin.dll… : every IExtensionApplication gets Initialize (Terminate
    ''' at QUIT), every CommandMethod is registered, and a Windows Forms message loop runs while
    ''' another thread reads standard input. A line names a command (any case, a leading "_" or "."
    ''' dropped); a running command's prompts take the next lines, and an empty line cancels.
    ''' </summary>
    Public Module CommandLine
        Private Lines As BlockingCollection(Of String)
        Private ReadOnly Pending As New Queue(Of String)
        Private ReadOnly Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Instances As New Dictionary(Of Type, Object)
        Private ReadOnly Extensions As New List(Of IExtensionApplication)
        ''' <summary>The host's own commands, by upper-case name.</summary>
        Friend ReadOnly HostCommands As New Dictionary(Of String, Action)
        Private Running As Boolean
        Private WithEvents Pump As System.Windows.Forms.Timer

        <STAThread>
        Public Function Main(args() As String) As Integer
            Commands.Clear() : Instances.Clear() : Extensions.Clear() : Pending.Clear() : HostCommands.Clear()
            HostCommands("QUIT") = AddressOf Quit
            HostCommands("SAVE") = Sub() AcApp.DocumentManager.MdiActiveDocument.Save()
            HostCommands("SELECT") = AddressOf SelectObjects
            HostCommands("CONTEXTMENU") = AddressOf ContextMenu
            HostCommands("ADESETCRDSYS") = AddressOf SetCoordinateSystem
            HostCommands("IMPORTGEDATA") = Sub() Console.WriteLine("Google Earth に接続できません。")
            Dim drawing As String = Nothing
            For Each arg In args
                If arg.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then drawing = arg
            Next
            AcApp.Open(drawing)
            For Each arg In args
                If Not arg.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then Load(arg)
            Next
            Dim queue As New BlockingCollection(Of String)
            Dim input = Console.In
            Lines = queue
            Dim reader As New Thread(Sub()
                                         Dim line = input.ReadLine()
                                         While line IsNot Nothing
                                             queue.Add(line)
                                             line = input.ReadLine()
                                         End While
                                         queue.CompleteAdding()
                                     End Sub)
            reader.IsBackground = True
            reader.Start()
            Pump = New System.Windows.Forms.Timer With {.Interval = 10}
            Pump.Start()
            Application.Run(AcApp.MainWindow)
            Pump.Dispose()
            Return 0
        End Function

        ''' <summary>NETLOAD: registers the commands and starts the extension applications.</summary>
        Private Sub Load(path As String)
            Dim asm = Assembly.LoadFrom(IO.Path.GetFullPath(path))
            Dim types() As Type
            Try
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
            For Each t In types
                For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static)
                    For Each attr As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                        Commands(attr.GlobalName) = m
                    Next
                Next
            Next
            For Each t In types
                If GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract Then
                    Dim ext = DirectCast(Activator.CreateInstance(t), IExtensionApplication)
                    Extensions.Add(ext)
                    ext.Initialize()
                End If
            Next
        End Sub

        Private Sub Pump_Tick(sender As Object, e As EventArgs) Handles Pump.Tick
            If Running Then Return
            For Each f As Form In Application.OpenForms
                If f.Modal Then Return
            Next
            Dim line As String = Nothing
            If Pending.Count > 0 Then
                line = Pending.Dequeue()
            ElseIf Not Lines.TryTake(line) Then
                If Lines.IsCompleted Then Quit()
                Return
            End If
            Execute(line)
        End Sub

        ''' <summary>Runs a string sent to the command line after the running command ends.</summary>
        Friend Sub Send(line As String)
            Pending.Enqueue(line)
        End Sub

        ''' <summary>
        ''' Runs a command; the document raises CommandWillStart before it and CommandEnded after
        ''' it (CommandFailed when it throws), with its upper-case name.
        ''' </summary>
        Private Sub Execute(line As String)
            Dim name = line.Trim().TrimStart("_"c, "."c)
            If name = "" Then Return
            Console.WriteLine("コマンド: " & name)
            Dim hostCommand As Action = Nothing
            Dim method As MethodInfo = Nothing
            Dim doc = AcApp.DocumentManager.MdiActiveDocument
            Dim globalName = name.ToUpperInvariant()
            Running = True
            Try
                If HostCommands.TryGetValue(globalName, hostCommand) Then
                    doc.OnCommandWillStart(globalName)
                    hostCommand()
                ElseIf Commands.TryGetValue(name, method) Then
                    doc.OnCommandWillStart(globalName)
                    Dim target As Object = Nothing
                    If Not method.IsStatic AndAlso Not Instances.TryGetValue(method.DeclaringType, target) Then
                        target = Activator.CreateInstance(method.DeclaringType)
                        Instances(method.DeclaringType) = target
                    End If
                    method.Invoke(target, Nothing)
                Else
                    Console.WriteLine("不明なコマンド """ & globalName & """。")
                    Return
                End If
                doc.OnCommandEnded(globalName)
            Catch ex As TargetInvocationException
                Console.WriteLine("例外: " & ex.InnerException.ToString())
                doc.OnCommandFailed(globalName)
            Finally
                Running = False
            End Try
        End Sub

        ''' <summary>SELECT: the objects typed become the pick-first set.</summary>
        Private Sub SelectObjects()
            Dim found = ReadSelection("オブジェクトを選択: ")
            If found Is Nothing Then Return
            Dim pickFirst = AcApp.DocumentManager.MdiActiveDocument.Editor.PickFirst
            pickFirst.Clear()
            pickFirst.AddRange(found.Select(Function(o) o.ObjectId))
            Console.WriteLine(found.Count & " 個を選択しました。")
        End Sub

        ''' <summary>
        ''' CONTEXTMENU: raises Popup of the object context menus whose class every object of the
        ''' pick-first set is of, lists their visible items (the enabled ones numbered, a disabled
        ''' one with its sub-items closed) and runs the Click of the number typed.
        ''' </summary>
        Private Sub ContextMenu()
            Dim db = HostApplicationServices.WorkingDatabase
            Dim objects = AcApp.DocumentManager.MdiActiveDocument.Editor.PickFirst.Select(Function(id) db.Find(id.Number)).ToList()
            Dim numbered As New List(Of Autodesk.AutoCAD.Windows.MenuItem)
            For Each menu In AcApp.ObjectMenus.ToList()
                If objects.Count = 0 OrElse Not objects.All(Function(o) menu.Key.Type.IsInstanceOfType(o)) Then Continue For
                menu.Value.OnPopup()
                ListItems(menu.Value.MenuItems, "", numbered)
            Next
            If numbered.Count = 0 Then
                Console.WriteLine("選べるメニュー項目はありません。")
                Return
            End If
            Dim line = ReadLine("番号: ")
            Dim n As Integer
            If line IsNot Nothing AndAlso Integer.TryParse(line, n) AndAlso n >= 1 AndAlso n <= numbered.Count Then numbered(n - 1).PerformClick()
        End Sub

        Private Sub ListItems(items As List(Of Autodesk.AutoCAD.Windows.MenuItem), indent As String, numbered As List(Of Autodesk.AutoCAD.Windows.MenuItem))
            For Each item In items.Where(Function(m) m.Visible AndAlso m.Text <> "")
                If Not item.Enabled Then
                    Console.WriteLine(indent & "-  " & item.Text)
                ElseIf item.MenuItems.Count > 0 Then
                    Console.WriteLine(indent & item.Text)
                    ListItems(item.MenuItems, indent & "  ", numbered)
                Else
                    numbered.Add(item)
                    Console.WriteLine(indent & numbered.Count & ". " & item.Text)
                End If
            Next
        End Sub

        ''' <summary>ADESETCRDSYS: asks for a coordinate system code and makes it the workspace's.</summary>
        Private Sub SetCoordinateSystem()
            Dim project = HostMapApplicationServices.Application.ActiveProject
            Console.WriteLine("現在の座標系: " & project.Projection)
            Do
                Dim code = ReadLine("座標系コード: ")
                If code Is Nothing Then Return
                Try
                    project.Projection = code
                    Return
                Catch ex As MapException
                    Console.WriteLine("座標系コードが正しくありません。")
                End Try
            Loop
        End Sub

        Private Sub Quit()
            Pump.Stop()
            For Each ext In Extensions
                ext.Terminate()
            Next
            For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                If f IsNot AcApp.MainWindow Then f.Dispose()
            Next
            Application.ExitThread()
        End Sub

        ''' <summary>
        ''' Writes the prompt and returns the next typed line, trimmed; Nothing when the user
        ''' cancels (an empty line or the end of input).
        ''' </summary>
        Friend Function ReadLine(prompt As String) As String
            Console.Write(prompt)
            Dim line As String = Nothing
            If Not Lines.TryTake(line, Timeout.Infinite) Then
                Console.WriteLine()
                Return Nothing
            End If
            Console.WriteLine(line)
            line = line.Trim()
            Return If(line = "", Nothing, line)
        End Function

        ''' <summary>A point typed as x,y[,z]; asks again for anything else, Nothing on cancel.</summary>
        Friend Function ReadPoint(prompt As String) As Point3d?
            Do
                Dim line = ReadLine(prompt)
                If line Is Nothing Then Return Nothing
                Dim parts = line.Split(","c)
                Dim values(2) As Double
                Dim ok = parts.Length = 2 OrElse parts.Length = 3
                For i = 0 To parts.Length - 1
                    ok = ok AndAlso Double.TryParse(parts(i), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, values(i))
                Next
                If ok Then Return New Point3d(values(0), values(1), values(2))
                Console.WriteLine("点が正しくありません。")
            Loop
        End Function

        ''' <summary>An object typed as its handle; asks again for an unknown handle, Nothing on cancel.</summary>
        Friend Function ReadObject(prompt As String) As DBObject
            Do
                Dim line = ReadLine(prompt)
                If line Is Nothing Then Return Nothing
                Dim obj = HostApplicationServices.WorkingDatabase.Find(line)
                If obj IsNot Nothing Then Return obj
                Console.WriteLine("オブジェクトが見つかりません。")
            Loop
        End Function

        ''' <summary>Objects typed as handles separated by spaces; Nothing on cancel.</summary>
        Friend Function ReadSelection(prompt As String) As List(Of DBObject)
            Dim line = ReadLine(prompt)
            If line Is Nothing Then Return Nothing
            Dim found As New List(Of DBObject)
            For Each h In line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim obj = HostApplicationServices.WorkingDatabase.Find(h)
                If obj IsNot Nothing Then found.Add(obj)
            Next
            Return found
        End Function
    End Module
End Namespace
