' Loads records from an XML index file into a grid whose columns depend on the shared CurrentCom,
' and checks for a listed file when a row is double-clicked. The caller sets CurrentCom,
' CurrentFile and, for core photos, CurrentId before the form loads. Load fills sXmlProp with the
' element names to collect and sKeyWord with the record element, then calls XnlCreate, which reads
' the first existing file in CurrentFile. XnlCreate calls XmlRead once per record, filling one
' string array whose indexes match sXmlProp, so grid column order follows sXmlProp. For reports,
' Load first reads a folder name and points CurrentFile at REPORT.XML inside that folder.
Imports System.Xml
Imports System.IO

Public Class ShowListForm
    ''' <summary>
    ''' Chooses the column layout in Load, and in XnlCreate whether records are filtered by
    ''' CurrentId.
    ''' </summary>
    Public Shared CurrentCom As String = ""
    ''' <summary>
    ''' One or more comma-separated XML paths; XnlCreate reads only the first that exists, and a
    ''' double-click looks for files in the folder of each.
    ''' </summary>
    Public Shared CurrentFile As String = ""
    Public Shared CurrentId As Integer = -1
    ''' <summary>
    ''' One String array per record read, in file order; Load turns each into a grid row.
    ''' </summary>
    Dim sXml As New ArrayList
    ''' <summary>
    ''' Element names whose text is collected; index i of a record array holds the text of element
    ''' sXmlProp(i).
    ''' </summary>
    Dim sXmlProp() As String = {}
    ''' <summary>
    ''' Name of the element that starts each record; XmlRead ends a record when it meets the next
    ''' one.
    ''' </summary>
    Dim sKeyWord As String


    Private Sub ShowListForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim j As Integer = 0
        Dim k As Integer
        Dim cname As String
        Dim ssXml() As String = New String(sXmlProp.Length - 1) {}
        Dim nInXml As Integer
        Dim s() As String
        Dim ss As String

        'XML構造作成
        nInXml = 0
        k = 0

        ' nInXml is never changed from 0, so the body runs once and leaves at the check below.
        While 1 = 1
            'コンポーネント形式毎に異なる設定を行う
            cname = CurrentCom
            Select Case cname
                Case "コア写真"
                    ReDim sXmlProp(3)
                    sKeyWord = "デジタルコア写真情報"
                    sXmlProp(0) = "写真ファイル名"
                    sXmlProp(1) = "コア上端深度"
                    sXmlProp(2) = "コア下端深度"
                    sXmlProp(3) = "ボーリング連番"
                    ' The last name, the serial number, gets no column, because XnlCreate only
                    ' uses it to filter and stores just the first three fields.
                    For i = 0 To sXmlProp.Length - 2
                        ss = sXmlProp(i)
                        If i = 1 Or i = 2 Then
                            ss = ss + "(m)"
                        End If
                        ListGridView.Columns.Add(sXmlProp(i), ss)
                    Next i

                Case "報告書"
                    '--既存報告書フォルダ名取得
                    ReDim sXmlProp(0)
                    sXmlProp(0) = "報告書フォルダ名"
                    ' This first pass collects only the folder-name element; with no readable file
                    ' or no record, the form closes.
                    If XnlCreate() = False OrElse sXml.Count = 0 Then
                        Me.Close()
                        Exit Sub
                    End If

                    ssXml = sXml(0)
                    ss = ssXml(0)  '既存報告書フォルダ名

                    '--既存報告書のファイルパス再構築(報告書フォルダの内容が変わるため)
                    s = CurrentFile.Split(","c)
                    CurrentFile = ""
                    ' Each path keeps its folder, trailing backslash included, and gets the folder
                    ' name plus REPORT.XML, e.g. "D:\A\I.XML" with folder "R1" gives
                    ' "D:\A\R1\REPORT.XML".
                    For i = 0 To s.Length - 1
                        CurrentFile = CurrentFile + s(i).Remove(s(i).LastIndexOf("\") + 1) + ss + "\REPORT.XML,"
                    Next
                    ' Drops the trailing comma so a later Split yields no empty path.
                    If CurrentFile.EndsWith(",") Then
                        CurrentFile = CurrentFile.Remove(CurrentFile.Length - 1)
                    End If

                    '--存在チェック
                    If Set_BaseMap.DoChkFileExist(CurrentFile, False, True) = False Then
                        Me.Close()
                        Exit Sub
                    End If

                    sXml.RemoveAt(0)

                    ReDim sXmlProp(1)
                    sKeyWord = "報告書ファイル情報"
                    sXmlProp(0) = "報告書ファイル名"
                    sXmlProp(1) = "報告書名"
                    For i = 0 To sXmlProp.Length - 1
                        ss = sXmlProp(i)
                        ListGridView.Columns.Add(sXmlProp(i), ss)
                    Next i

                Case "その他の地質・土質調査成果"
                    ReDim sXmlProp(1)
                    sKeyWord = "その他電子情報"
                    sXmlProp(0) = "電子データファイル名"
                    sXmlProp(1) = "電子データファイル内容"
                    For i = 0 To sXmlProp.Length - 1
                        ' Only the header text loses the prefix; the column name keeps the full
                        ' element name.
                        ss = sXmlProp(i).Replace("電子データ", "")
                        ListGridView.Columns.Add(sXmlProp(i), ss)
                    Next i

            End Select


            'XML内容作成
            sXml.Clear()
            If XnlCreate() = False Then
                Me.Close()
            End If

            If sXml.Count > 0 Then
                ' Each array fills the cells in column order, and the row header shows a 1-based
                ' count, e.g. the third row shows 3.
                For Each ssXml In sXml
                    ListGridView.Rows.Add(ssXml)

                    'No表示
                    ListGridView.Rows(j).HeaderCell.Value = CStr(j + 1)
                    j += 1
                Next
            End If

            '行ヘッダー幅を自動調整
            If ListGridView.Rows.Count > 0 Then ListGridView.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders)

            If nInXml = 0 Then
                Exit While
            End If
            k += 1
            If k > 1 Then Exit While
        End While

        Text = CurrentCom

        'XMLの内容に基づいてグリッドを再調整
        ListGridView.AutoResizeColumns()

    End Sub

    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ListGridView.CellDoubleClick
        Dim fn As String = ""
        Dim dirname As String
        Dim ss As Boolean

        ' A double-click on the column header gives row -1, which names no file.
        If e.RowIndex < 0 Then Exit Sub

        'ファイル名取得
        fn = CStr(ListGridView.Rows(e.RowIndex).Cells(0).Value)
        ' Column 0 holds the file name in every mode. It is looked for in the folder of each path
        ' of CurrentFile, e.g. "D:\x\y.XML,E:\x\y.XML" gives "D:\x\,E:\x\".
        dirname = ""
        For Each sFile As String In CurrentFile.Split(","c)
            dirname = dirname + sFile.Remove(sFile.LastIndexOf("\") + 1) + ","
        Next

        If fn <> "" Then
            ss = Set_BaseMap.DoChkFileExist(Set_BaseMap.JoinFilePath(dirname.TrimEnd(","c), fn), True, True)
        End If

    End Sub

    Public Function XnlCreate() As Boolean
        Dim i As Integer
        Dim reader As XmlReader = Nothing
        Dim setting As New XmlReaderSettings()

        ' DTDs in the file are allowed, while the null resolver keeps external resources from
        ' being fetched.
        setting.ProhibitDtd = False
        setting.XmlResolver = Nothing

        '存在するXMLのみ読み込む
        Dim s() As String = CurrentFile.Split(","c)
        ' Only the first existing path is opened; if none exists, the function returns False.
        For i = 0 To s.Length - 1
            If File.Exists(s(i)) Then
                reader = XmlReader.Create(s(i), setting)
                Exit For
            End If
        Next i
        If reader Is Nothing Then
            Return False
        End If


        ' One array is reused for every record and copied before storing, because the next XmlRead
        ' writes into it again.
        Dim ssXml() As String = New String(sXmlProp.Length - 1) {}

        Dim ret As String
        ' Finally closes the reader when a record fails to read, as XmlRead does at the end.
        Try
            Do
                ret = XmlRead(reader, ssXml)
                If ret = "XML_DATA_NOTHING" Then
                    Exit Do
                End If
                ' Core-photo records are kept only when the fourth field equals CurrentId,
                ' compared through VB's string-to-number conversion, and only the three displayed
                ' fields are stored.
                If CurrentCom = "コア写真" Then
                    If ssXml(3) = CurrentId Then
                        Dim s1(2) As String
                        s1(0) = ssXml(0)
                        s1(1) = ssXml(1)
                        s1(2) = ssXml(2)

                        sXml.Add(s1)
                    End If
                Else
                    Dim s1(ssXml.Length - 1) As String
                    ssXml.CopyTo(s1, 0)

                    sXml.Add(s1)
                End If

                ' Cleared so a field missing from the next record stays Nothing instead of keeping
                ' this record's value.
                Array.Clear(ssXml, 0, ssXml.Length)

                ' The last record arrives together with XML_READER_CLOSE, so the loop stops only
                ' after storing it.
                If ret = "XML_READER_CLOSE" Then
                    Exit Do
                End If
            Loop
        Finally
            reader.Close()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Reads one record, writing each matched element's text into sProp at that element's sXmlProp
    ''' index. It returns "" when a sKeyWord start element appears after at least one field, leaving
    ''' that element as the start of the next record. At the end of input it closes the reader and
    ''' returns XML_READER_CLOSE if any field was read, otherwise XML_DATA_NOTHING.
    ''' </summary>
    Public Function XmlRead(ByVal reader As XmlReader, ByRef sProp() As String) As String
        Dim i As Integer
        Dim start1, start2 As Boolean
        Dim ss, sss As String

        start1 = False
        start2 = False
        While reader.Read()
            If reader.IsStartElement() Then
                ' Empty elements carry no text, so their field stays unset, and an empty sKeyWord
                ' element does not end a record.
                If reader.IsEmptyElement Then
                    Continue While
                End If

                ' On a match the loop exits with i at the matched index, which the assignment
                ' below uses.
                For i = 0 To sXmlProp.Length - 1
                    ss = sXmlProp(i)
                    If ss = reader.Name Then
                        start1 = True
                        Exit For
                    End If
                Next

                If start1 Then
                    ' Steps onto the content node, whose text ReadString returns, e.g. <a>1.5</a>
                    ' gives "1.5".
                    reader.Read()
                    sss = reader.ReadString()
                    sProp(i) = sss
                    start2 = True
                    start1 = False
                End If

                If reader.Name = sKeyWord And start2 Then
                    Return ""
                End If
            End If
        End While

        reader.Close()

        If start2 Then
            Return "XML_READER_CLOSE"
        Else
            Return "XML_DATA_NOTHING"
        End If
    End Function

End Class
