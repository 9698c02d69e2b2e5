' Loads in-situ test results from an XML file into five DataGridViews when the form opens. For
' each test type, the Load handler puts element names built from sKeyWord into sXmlProp, adds
' matching columns, then calls SetGridData. SetGridData clears sXml and has XnlCreate read every
' record into it through repeated XmlRead calls, then turns each record into a row. sXmlProp and
' sKeyWord must be set before SetGridData runs, because reading matches element names against them
' and stores each value at the matching index.
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO

Public Class TestInfoForm
    ''' <summary>
    ''' Comma-separated list of paths; XnlCreate reads only the first one that exists.
    ''' </summary>
    Public Shared CurrentFile As String = ""
    ''' <summary>
    ''' Records from the last read, each a String array in sXmlProp order; SetGridData clears it
    ''' before each read.
    ''' </summary>
    Dim sXml As New ArrayList
    Dim sXmlProp() As String = {}
    Dim sKeyWord As String

    Private Sub TestInfoForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim bCreate As Boolean
        Dim cnt, i As Integer
        Dim com As String
        cnt = 0

        '孔内水平載荷試験
        ReDim sXmlProp(6)
        sKeyWord = "孔内水平載荷試験"
        sXmlProp(0) = sKeyWord + "_試験深度"
        sXmlProp(1) = sKeyWord + "_試験方法"
        sXmlProp(2) = sKeyWord + "_初期圧"
        sXmlProp(3) = sKeyWord + "_降伏圧"
        sXmlProp(4) = sKeyWord + "_変形係数"
        sXmlProp(5) = sKeyWord + "_割線弾性係数"
        sXmlProp(6) = sKeyWord + "_接線弾性係数"
        ' Header text drops the keyword prefix and adds a unit. For example, index 2
        ' "孔内水平載荷試験_初期圧" becomes "初期圧(kN/m2)", while index 1 gets no unit.
        For i = 0 To sXmlProp.Length - 1
            com = sXmlProp(i).Replace(sKeyWord + "_", "")
            If i = 0 Then com = com + "(m)"
            If i > 1 Then com = com + "(kN/m2)"
            GridView0.Columns.Add(sXmlProp(i), com)
        Next
        bCreate = SetGridData(GridView0, sXmlProp.Length)

        'ボーリング孔を利用した透水試験
        ReDim sXmlProp(2)
        sKeyWord = "透水試験"
        sXmlProp(0) = sKeyWord + "_上端深度"
        sXmlProp(1) = sKeyWord + "_下端深度"
        sXmlProp(2) = sKeyWord + "_透水係数"
        For i = 0 To sXmlProp.Length - 1
            com = sXmlProp(i).Replace(sKeyWord + "_", "")
            If i < 2 Then
                com = "試験区間:" + com + "(m)"
            End If
            If i = 2 Then
                com = com + "(cm/sec)"
            End If
            GridView1.Columns.Add(sXmlProp(i), com)
        Next
        bCreate = SetGridData(GridView1, sXmlProp.Length)

        'P波試験
        ReDim sXmlProp(3)
        sKeyWord = "P波試験"
        ' An empty name matches no XML element. For GridView2, XnlCreate writes the keyword into
        ' index 0, so the first column shows which wave test each row holds.
        sXmlProp(0) = ""
        sXmlProp(1) = sKeyWord + "_上端深度"
        sXmlProp(2) = sKeyWord + "_下端深度"
        sXmlProp(3) = sKeyWord + "_速度"
        For i = 0 To sXmlProp.Length - 1
            com = sXmlProp(i).Replace(sKeyWord + "_", "")
            If (i = 1 Or i = 2) Then
                com = "試験区間:" + com + "(m)"
            End If
            If (i = 3) Then
                com = com + "(cm/sec)"
            End If
            GridView2.Columns.Add(sXmlProp(i), com)
        Next
        bCreate = SetGridData(GridView2, sXmlProp.Length)

        'S波試験
        sKeyWord = "S波試験"
        ' Reuses the four-slot array without ReDim and adds no columns, so S-wave rows go into the
        ' P-wave grid after the existing rows.
        sXmlProp(0) = ""
        sXmlProp(1) = sKeyWord + "_上端深度"
        sXmlProp(2) = sKeyWord + "_下端深度"
        sXmlProp(3) = sKeyWord + "_速度"
        bCreate = SetGridData(GridView2, sXmlProp.Length, True)

        'その他原位置試験
        ReDim sXmlProp(3)
        sKeyWord = "その他原位置試験"
        sXmlProp(0) = sKeyWord + "_試験名"
        sXmlProp(1) = sKeyWord + "_上端深度"
        sXmlProp(2) = sKeyWord + "_下端深度"
        sXmlProp(3) = sKeyWord + "_試験結果"
        For i = 0 To sXmlProp.Length - 1
            com = sXmlProp(i).Replace(sKeyWord + "_", "")
            If (i = 1 Or i = 2) Then
                com = "試験区間:" + com + "(m)"
            End If
            GridView3.Columns.Add(sXmlProp(i), com)
        Next
        bCreate = SetGridData(GridView3, sXmlProp.Length)

        '孔内水位
        ReDim sXmlProp(1)
        sKeyWord = "孔内水位"
        sXmlProp(0) = sKeyWord + "_測定年月日"
        sXmlProp(1) = sKeyWord + "_孔内水位"
        For i = 0 To sXmlProp.Length - 1
            com = sXmlProp(i).Replace(sKeyWord + "_", "")
            If (i = 1) Then
                com = com + "(m)"
            End If
            GridView4.Columns.Add(sXmlProp(i), com)
        Next
        bCreate = SetGridData(GridView4, sXmlProp.Length)

    End Sub

    Public Function XnlCreate(Optional ByVal bPSLY As Boolean = False) As Boolean

        Dim i As Integer
        Dim set1 As New XmlReaderSettings()
        Dim sFiles As String()
        ' DTDs are allowed, and with XmlResolver set to Nothing, external resources are not
        ' fetched.
        set1.ProhibitDtd = False
        set1.XmlResolver = Nothing
        Dim xmlr As XmlReader = Nothing
        sFiles = CurrentFile.Split(","c)
        For i = 0 To sFiles.Length - 1
            If File.Exists(sFiles(i)) Then
                xmlr = XmlReader.Create(sFiles(i), set1)
                Exit For
            End If
        Next

        ' If no listed file exists, no records are read and the result is False; the grid keeps
        ' only its columns.
        If xmlr Is Nothing Then Return False

        Dim s() As String
        ' One slot per property; XmlRead writes each value at the index of its matching element
        ' name.
        ReDim s(sXmlProp.Length - 1)
        Dim rdr As String
        ' Finally closes the reader when a record fails to read, as XmlRead does at the end.
        Try
            Do
                rdr = XmlRead(xmlr, s)
                If rdr = "XML_DATA_NOTHING" Then
                    Exit Do
                End If
                If bPSLY Then
                    Dim s2() As String
                    ReDim s2(s.Length - 1)
                    ' A copy is stored because s is reused and cleared for the next record. Adding
                    ' s itself would leave every entry sharing one cleared array.
                    s.CopyTo(s2, 0)
                    s2(0) = sKeyWord
                    sXml.Add(s2)
                Else
                    Dim s2() As String
                    ReDim s2(s.Length - 1)
                    s.CopyTo(s2, 0)
                    sXml.Add(s2)
                End If
                ' Clearing stops values of fields missing from the next record from carrying over.
                Array.Clear(s, 0, s.Length)
                ' The stream ended after data was collected, so the last record has just been
                ' added.
                If rdr = "XML_READER_CLOSE" Then
                    Exit Do
                End If
            Loop
        Finally
            xmlr.Close()
        End Try
        Return True
    End Function

    Public Function XmlRead(ByVal reader As XmlReader, ByRef sProp() As String) As String

        Dim bets As Boolean = False
        Dim beDT As Boolean = False
        ' beDT records whether this call collected any field; it decides both the early return and
        ' the final return value.
        Do While reader.Read()
            If (reader.IsStartElement()) Then
                If reader.IsEmptyElement Then Continue Do

                Dim sKW As String
                Dim i As Integer
                For i = 0 To sXmlProp.Length - 1
                    sKW = sXmlProp(i)
                    If sKW = reader.Name Then
                        bets = True
                        Exit For
                    End If
                Next
                If bets Then
                    ' Moves onto the element's text content, which ReadString then returns.
                    reader.Read()
                    sProp(i) = reader.ReadString()
                    beDT = True
                    bets = False
                End If

                ' A keyword start element seen after data marks the start of the next record, so
                ' the current one is complete. The reader stays there, and the next call continues
                ' past it. The first keyword element arrives with beDT False and is passed over.
                If reader.Name = sKeyWord And beDT Then
                    Return ""
                End If

            End If
        Loop

        reader.Close()
        If (beDT) Then
            Return "XML_READER_CLOSE"
        Else
            Return "XML_DATA_NOTHING"
        End If
    End Function

    Public Function SetGridData(ByVal GridView As DataGridView, ByVal nprops As Integer, Optional ByVal badd As Boolean = False) As Boolean

        Dim bok As Boolean
        Dim bret As Boolean
        Dim s1(nprops - 1) As String
        Dim i As Integer
        ' Sets the starting row index for header numbering. When appending, it starts after the
        ' existing rows; for example, 3 P-wave rows make the first S-wave row "4".
        If badd = False Then
            i = 0
        Else
            i = GridView.RowCount
        End If

        ' Each grid gets only the records read for its own sXmlProp.
        sXml.Clear()

        ' Only GridView2 gets the keyword written into column 0.
        If GridView Is GridView2 Then
            bok = XnlCreate(True)
        Else
            bok = XnlCreate()
        End If

        If sXml.Count > 0 Then
            ' Each record array becomes one row, its elements filling the columns in order, and
            ' its header shows the 1-based row number.
            For Each s1 In sXml
                GridView.Rows.Add(s1)
                GridView.Rows(i).HeaderCell.Value = CStr(i + 1)
                i = i + 1
            Next
        End If

        ' The row header width is sized only when rows exist.
        If GridView.Rows.Count > 0 Then GridView.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders)
        GridView.AutoResizeColumns()
        Return bret
    End Function

End Class
