' Lets the user pick one of the SDF files linked to the current map, list the electronic-delivery
' folders assigned to it, and rebuild that file from the folders' XML. SDFList is built from the
' map's layers and sorted, and it gives the rows of DataGridView1; a row's index also serves as
' the SdfId of ImpData entries. The selected file's entries live only in DataGridView2, while
' those of every other file wait in IMPList, so SaveImpData has to move the grid back into IMPList
' before ShowImpData pulls another file's entries out. Updating deletes every feature, re-inserts
' boring records plus one delivery record per grid row through SdfFileAdd, and may then connect
' the file to the map. ElemName1 and ElemName2 are shared buffers: the XML readers write their
' column 2 and the insert code reads it.
Imports System.IO
Imports System.Xml
Imports ManagedMapApi
Imports OSGeo.MapGuide
Imports OSGeo.FDO.Connections
Imports OSGeo.FDO.Commands
Imports OSGeo.FDO.Schema
Imports OSGeo.FDO.ClientServices
Imports OSGeo.FDO.Expression
Imports OSGeo.FDO.Geometry
Imports Autodesk.Gis.Map.Platform

Public Class Dialog1
    ''' <summary>
    ''' Appended directly to a delivery folder path that already ends in a backslash, so "folder\"
    ''' becomes "folder\INDEX_D.XML".
    ''' </summary>
    Public Const XmlIndexFile = "INDEX_D.XML"
    ''' <summary>
    ''' Relative to the same delivery folder as XmlIndexFile; SdfFileAdd writes boring features only
    ''' when this file exists.
    ''' </summary>
    Public Const XmlBoringFile = "BORING\BORING.XML"
    ''' <summary>
    ''' Relative to the delivery folder; XmlPicRead reads it to count core photos per bore.
    ''' </summary>
    Public Const XmlPicFile = "BORING\PIC\COREPIC.XML"
    ''' <summary>
    ''' Button_Create skips this many leading characters of the last listed file name before reading
    ''' a number from it.
    ''' </summary>
    Public Const SdfFile = "FDO_"
    ''' <summary>
    ''' Joined with SchemaNo to name the schema; with SchemaNo = 1 this gives "スキーマ1", the literal
    ''' that the insert and delete code uses.
    ''' </summary>
    Public Const SchemaName = "スキーマ"
    ''' <summary>
    ''' Prefix of the boring feature class name, followed by "_" and the SDF file name without its
    ''' extension; SdfFileConnect also uses it to name a .layer file.
    ''' </summary>
    Public Const ClassName1 = "ボーリング情報"
    ''' <summary>
    ''' Prefix of the delivery feature class name, built in the same way as ClassName1.
    ''' </summary>
    Public Const ClassName2 = "電子納品情報"

    Public SdfFileNo As Integer = 1
    ''' <summary>
    ''' Button_Create sets this to 1 before SdfCreate names the schema, and SdfFileRead and
    ''' SetImpData build their class names from it.
    ''' </summary>
    Public SchemaNo As Integer = 1
    ''' <summary>
    ''' During SdfFileAdd it counts the grid rows from 1 and is written as 電子納品情報ID into each boring
    ''' feature, which ties that feature to its delivery record; Button_Add stores its current value
    ''' as a new entry's id.
    ''' </summary>
    Public IdNo As Integer = 1

    ''' <summary>
    ''' Each row is {property name, type code, current value}. SdfCreate maps the codes as "0"
    ''' string, "1" Int32, "2" Double and "3" point geometry. XmlRead fills column 2 for elements
    ''' whose name matches column 0. SdfFileAdd refers to row 12 for the serial number, so the row
    ''' order must stay as it is.
    ''' </summary>
    Public ElemName1(,) As String = {{"ボーリング名", "0", ""}, _
                                     {"業務名称", "0", ""}, _
                                     {"業務略称", "0", ""}, _
                                     {"受注者名", "0", ""}, _
                                     {"孔口標高", "2", ""}, _
                                     {"掘進長", "2", ""}, _
                                     {"柱状図区分", "0", ""}, _
                                     {"測地系", "0", ""}, _
                                     {"コア写真枚数", "1", ""}, _
                                     {"ボーリング交換用データファイル名", "0", ""}, _
                                     {"電子柱状図ファイル名", "0", ""}, _
                                     {"電子簡略柱状図ファイル名", "0", ""}, _
                                     {"ボーリング連番", "1", ""}, _
                                     {"東座標", "2", ""}, _
                                     {"北座標", "2", ""}, _
                                     {"経度_度", "0", ""}, _
                                     {"経度_分", "0", ""}, _
                                     {"経度_秒", "0", ""}, _
                                     {"緯度_度", "0", ""}, _
                                     {"緯度_分", "0", ""}, _
                                     {"緯度_秒", "0", ""}, _
                                     {"電子納品情報ID", "1", ""}, _
                                     {"ジオメトリ", "3", ""}}

    ''' <summary>
    ''' Same layout as ElemName1, but for delivery data. SdfFileAdd and Button_Add address rows by
    ''' position: 0 id, 1 to 3 names, 4 path, 5 media number, 6 media total. Rows with code "2" are
    ''' left out of both the schema and the insert.
    ''' </summary>
    Public ElemName2(,) As String = {{"電子納品情報ID", "2", ""}, _
                                     {"業務名称", "1", ""}, _
                                     {"業務略称", "1", ""}, _
                                     {"受注者名", "1", ""}, _
                                     {"path", "0", ""}, _
                                     {"メディア番号", "1", ""}, _
                                     {"メディア総枚数", "1", ""}}

    ''' <summary>
    ''' Holds one entry per core photo, set to the bore serial number that XmlPicRead read for it.
    ''' It must already be an array, even an empty one from ReDim COREPIC(-1), before XmlPicRead
    ''' appends to it.
    ''' </summary>
    Public COREPIC() As Integer
    ''' <summary>
    ''' The file-name part of each SDFList entry, at the same index.
    ''' </summary>
    Public SdfFileName() As String
    ''' <summary>
    ''' Folder of the last INDEX_D.XML chosen in Button_Add, kept with its trailing backslash.
    ''' </summary>
    Public IndexPath As String = ""
    Public XmlFilePath As String = "disk1\"
    ''' <summary>
    ''' Full paths of the connected SDF files, sorted by GetConnectSDF, plus any file added by
    ''' Button_Create at the end; index i matches DataGridView1 row i.
    ''' </summary>
    Public SDFList As ArrayList
    ''' <summary>
    ''' ImpData entries for the files whose rows are not currently shown in DataGridView2.
    ''' </summary>
    Public IMPList As ArrayList
    ''' <summary>
    ''' The DataGridView1 row whose entries are currently held in DataGridView2; SaveImpData tags
    ''' the grid rows with it when the selection changes.
    ''' </summary>
    Public iCurrentRow As Integer = -1

    ''' <summary>
    ''' One delivery entry. Name, sName, Count ("number/total"), fPath and id map to DataGridView2
    ''' columns 0 to 4, and SdfId is the DataGridView1 row the entry belongs to.
    ''' </summary>
    Private Structure ImpData
        Public SdfId As Integer
        Public Name As String
        Public sName As String
        Public Count As String
        Public fPath As String
        Public id As String
    End Structure

    '座標系追加（2009/02/12 Utility.dll追加）
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' Replaced on the next line by the map's file list; SetForm reads SDFList, so it must be
        ' filled before the grid is built.
        SDFList = New ArrayList
        SDFList = GetConnectSDF()
        Call SetForm()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        IMPList = New ArrayList
        Dim i As Integer
        ' Loads the delivery records of every connected file into IMPList, each tagged with that
        ' file's index.
        For i = 0 To SDFList.Count - 1
            Call SetImpData(SDFList(i), i)
        Next
        ' Row 0 is blank when no file is connected, and then nothing is shown; otherwise row 0's
        ' entries move out of IMPList and into the grid.
        If Trim(DataGridView1.Rows(0).Cells(0).Value) <> "" Then
            Call ShowImpData(0)
        End If
        ' SetForm leaves iCurrentRow on the last filled row, so it is reset to 0 here to match the
        ' row that is shown and selected.
        iCurrentRow = 0

        DataGridView1.Rows(0).Cells(0).Selected = True
        ' Makes the single column fill the grid, less the row header and a 6-pixel margin.
        DataGridView1.Columns(0).Width = DataGridView1.Width - DataGridView1.RowHeadersWidth - 6
    End Sub

    'フォームを設定する
    Private Sub SetForm()
        Dim cnt As Integer = 0

        ' Values are blanked before the row count changes, so rows past the end of the file list
        ' end up empty rather than holding stale names.
        Call ClearCell(DataGridView1)
        ' The grid always shows at least 5 rows, and one row per file when there are more than 5.
        DataGridView1.RowCount = 5
        If Not (SDFList Is Nothing) Then
            If SDFList.Count > 5 Then
                DataGridView1.RowCount = SDFList.Count
            End If
        End If

        DataGridView2.RowCount = 5

        If Not (SDFList Is Nothing) Then
            ReDim SdfFileName(SDFList.Count - 1)
            For Each item As String In SDFList
                ' Keeps the text after the last backslash, so "db\FDO_1.sdf" becomes "FDO_1.sdf";
                ' the full path goes to the tooltip instead.
                SdfFileName(cnt) = item.Remove(0, item.LastIndexOf("\") + 1)
                DataGridView1.Rows(cnt).Cells(0).Value = SdfFileName(cnt)
                DataGridView1.Rows(cnt).Cells(0).ToolTipText = item
                DataGridView1.Rows(cnt).Cells(0).Selected = True
                ' Once the loop ends, iCurrentRow points at the last file row.
                iCurrentRow = cnt
                cnt += 1
            Next
        End If

        ' Numbers the row headers from 1 across every row, including the blank ones.
        For cnt = 0 To (DataGridView1.RowCount - 1)
            DataGridView1.Rows(cnt).HeaderCell.Value = (cnt + 1).ToString()
        Next

        For cnt = 0 To (DataGridView2.RowCount - 1)
            DataGridView2.Rows(cnt).HeaderCell.Value = (cnt + 1).ToString()
        Next

    End Sub

    'SDFファイルを作成する関数
    '　引数　：　作成するファイル名
    '　戻り値：　無し
    Private Sub SdfCreate(ByVal sdfFilePath As String)

        Dim dValue As New Global.Utility.CMath.DmsValue
        Dim dValue1 As New Global.Utility.CMath.DmsValue
        Dim pos1 As New Global.Utility.CMath.Vector3D
        Dim iCount As Integer

        Try
            'ファイルが存在すれば削除する
            Dim sdfFile As New IO.FileInfo(sdfFilePath)
            ' An existing file is removed so that CreateDataStore starts from an empty file;
            ' sdfFilePath becomes the full path that the provider is given.
            If sdfFile.Exists Then
                sdfFile.Delete()
            End If
            sdfFilePath = sdfFile.FullName

            ' プロバイダー取得
            Dim sProvider As String = "OSGeo.SDF.3.4"

            ' SDFファイル生成・接続オブジェクト
            Dim oConnection As OSGeo.FDO.Connections.IConnection
            ' 接続マネージャーオブジェクト
            Dim oConnectionManager As OSGeo.FDO.IConnectionManager

            ' Connects through the SDF provider named above; the same "File" setting is given both
            ' to the connection and to the data store command.
            oConnectionManager = OSGeo.FDO.ClientServices.FeatureAccessManager.GetConnectionManager()
            oConnection = oConnectionManager.CreateConnection(sProvider)

            Dim oProperties As OSGeo.FDO.Connections.IConnectionPropertyDictionary = oConnection.ConnectionInfo.ConnectionProperties
            oProperties.SetProperty("File", sdfFilePath)

            ' データストア生成処理
            Dim oCreateDataStore As OSGeo.FDO.Commands.DataStore.ICreateDataStore
            ' The data store is created through the connection before the connection is opened,
            ' and the open call below then works on the new file.
            oCreateDataStore = oConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_CreateDataStore)

            oCreateDataStore.DataStoreProperties.SetProperty("File", sdfFilePath)
            ' データストア実行
            oCreateDataStore.Execute()

            ' データストア操作
            If oConnection.Open() = OSGeo.FDO.Connections.ConnectionState.ConnectionState_Open Then
                'ボーリング情報フィーチャークラスの追加

                ' フィーチャークラス生成
                Dim oFeatureClass As New OSGeo.FDO.Schema.FeatureClass("ボーリング情報_" & Mid(sdfFile.Name, 1, Len(sdfFile.Name) - 4), "")

                '主キー id を追加する
                Dim idprop As New OSGeo.FDO.Schema.DataPropertyDefinition("id", "")
                idprop.DataType = OSGeo.FDO.Schema.DataType.DataType_Int32
                idprop.IsAutoGenerated = True
                oFeatureClass.Properties.Add(idprop)

                oFeatureClass.IdentityProperties.Add(idprop)

                ' Adds one property per ElemName1 row, chosen by type code; for example "ボーリング名"
                ' has code "0" and becomes a string property.
                For iCount = 0 To UBound(ElemName1)
                    Dim sType As String = ElemName1(iCount, 1)
                    If sType = "0" Then

                        '文字列型のプロパティ追加（ボーリング名、業務名称、業務略称、受注者名、柱状図区分、測地系、ボーリング交換用データファイル名、電子柱状図ファイル名、電子簡略柱状図ファイル名）
                        Dim featureNameProp As New OSGeo.FDO.Schema.DataPropertyDefinition(ElemName1(iCount, 0), "")
                        featureNameProp.DataType = OSGeo.FDO.Schema.DataType.DataType_String
                        oFeatureClass.Properties.Add(featureNameProp)
                    ElseIf sType = "1" Then

                        ' 整数型のプロパティ追加（コア写真枚数、ボーリング連番、電子納品情報ID）
                        Dim intProp As New OSGeo.FDO.Schema.DataPropertyDefinition(ElemName1(iCount, 0), "")
                        intProp.DataType = OSGeo.FDO.Schema.DataType.DataType_Int32
                        oFeatureClass.Properties.Add(intProp)
                    ElseIf sType = "2" Then

                        ' 小数点を含む実数プロパティ追加（東座標、北座標、孔口標高、掘進長）
                        Dim doubleProp As New OSGeo.FDO.Schema.DataPropertyDefinition(ElemName1(iCount, 0), "")
                        doubleProp.DataType = OSGeo.FDO.Schema.DataType.DataType_Double
                        oFeatureClass.Properties.Add(doubleProp)
                    ElseIf sType = "3" Then

                        '形状情報 (ジオメトリ)プロパティ追加
                        Dim featureGeometryProp As New OSGeo.FDO.Schema.GeometricPropertyDefinition(ElemName1(iCount, 0), "")

                        ' Only point geometry is allowed, and this property becomes the class's
                        ' geometry property.
                        featureGeometryProp.GeometryTypes = OSGeo.FDO.Common.GeometricType.GeometricType_Point

                        ' プロパティ用コレクションへの追加
                        oFeatureClass.Properties.Add(featureGeometryProp)
                        oFeatureClass.GeometryProperty = featureGeometryProp
                    End If
                Next

                '電子納品情報フィーチャークラスの追加

                ' フィーチャークラス生成
                Dim oFeatureClass1 As New OSGeo.FDO.Schema.FeatureClass("電子納品情報_" & Mid(sdfFile.Name, 1, Len(sdfFile.Name) - 4), "")

                '主キー id を追加する
                Dim idprop1 As New OSGeo.FDO.Schema.DataPropertyDefinition("id", "")
                idprop1.DataType = OSGeo.FDO.Schema.DataType.DataType_Int32
                idprop1.IsAutoGenerated = True
                oFeatureClass1.Properties.Add(idprop1)

                oFeatureClass1.IdentityProperties.Add(idprop1)


                '形状情報 (ジオメトリ)プロパティ追加
                Dim featureGeometryProp1 As New OSGeo.FDO.Schema.GeometricPropertyDefinition("ジオメトリ", "")

                featureGeometryProp1.GeometryTypes = OSGeo.FDO.Common.GeometricType.GeometricType_Point

                ' プロパティ用コレクションへの追加
                oFeatureClass1.Properties.Add(featureGeometryProp1)
                oFeatureClass1.GeometryProperty = featureGeometryProp1

                For iCount = 0 To UBound(ElemName2)
                    ' Rows with code "2" are skipped, so the ID row of ElemName2 gets no property
                    ' here; every other row becomes a string property unless its name is 電子納品情報ID.
                    If ElemName2(iCount, 1) <> "2" Then
                        If ElemName2(iCount, 0) = "電子納品情報ID" Then
                            '整数型のプロパティ追加（電子納品情報ID）
                            Dim intProp As New OSGeo.FDO.Schema.DataPropertyDefinition(ElemName2(iCount, 0), "")
                            intProp.DataType = OSGeo.FDO.Schema.DataType.DataType_Int32
                            oFeatureClass1.Properties.Add(intProp)
                        Else
                            '文字列型のプロパティ追加()
                            Dim featureNameProp As New OSGeo.FDO.Schema.DataPropertyDefinition(ElemName2(iCount, 0), "")
                            featureNameProp.DataType = OSGeo.FDO.Schema.DataType.DataType_String
                            oFeatureClass1.Properties.Add(featureNameProp)
                        End If
                    End If
                Next

                Dim apCommand As OSGeo.FDO.Commands.Schema.IApplySchema
                apCommand = oConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_ApplySchema)

                ' With SchemaNo = 1 the schema is named "スキーマ1"; the select, insert and delete
                ' code finds both classes under that name.
                Dim oFeatureSchema As New OSGeo.FDO.Schema.FeatureSchema(SchemaName & Format(SchemaNo), "")

                oFeatureSchema.Classes.Add(oFeatureClass)
                oFeatureSchema.Classes.Add(oFeatureClass1)
                apCommand.FeatureSchema = oFeatureSchema
                ' Both classes are applied together in one schema before the connection closes.
                apCommand.Execute()
                oConnection.Close()
            Else
                Response.Write(sdfFilePath & " との接続に失敗しました。")
            End If
        Catch ex As Exception
            ' Any exception raised while creating the file is reported here and then swallowed, so
            ' Button_Create continues normally.
            MsgBox("SDFファイルを作成できませんでした。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "ファイルエラー")
        End Try
    End Sub

    'index_d.xmlより表示に必要な情報を取得
    Public Sub XmlIndexRead(ByVal fName As String)
        ' Walks every element of the index file, and for each name that matches a row of ElemName2
        ' column 0 stores the element's text in column 2. A row whose element is absent keeps the
        ' value from the previous call.
        Dim xmlSet As XmlReaderSettings
        Dim reader As XmlReader = Nothing
        Dim sTxt As String
        Dim i As Integer

        Try
            xmlSet = New XmlReaderSettings
            ' DTDs are allowed, but with XmlResolver set to Nothing no external resource is
            ' fetched.
            xmlSet.ProhibitDtd = False
            xmlSet.XmlResolver = Nothing
            reader = XmlReader.Create(fName, xmlSet)
            sTxt = ""
            While reader.Read
                If reader.IsStartElement Then
                    ' An empty element such as <path/> stores "".
                    If reader.IsEmptyElement Then
                        For i = 0 To UBound(ElemName2)
                            If reader.Name = ElemName2(i, 0) Then
                                sTxt = ""
                                ElemName2(i, 2) = sTxt
                                Exit For
                            End If
                        Next
                    Else
                        For i = 0 To UBound(ElemName2)
                            If reader.Name = ElemName2(i, 0) Then
                                ' Read moves inside the element, IsStartElement moves to its
                                ' content, and ReadString returns the text, so <業務名称>X</業務名称>
                                ' stores "X".
                                reader.Read()
                                reader.IsStartElement()
                                sTxt = reader.ReadString
                                ElemName2(i, 2) = sTxt
                                Exit For
                            End If
                        Next
                    End If
                End If
            End While

        Catch ex As Exception
        Finally
            ' Exceptions are ignored, and the reader is closed in every case.
            If Not IsNothing(reader) Then reader.Close()
        End Try
    End Sub

    'コア写真が付属している場合Xmlより情報を取得
    Public Sub XmlPicRead(ByVal fName As String)
        ' Appends the bore serial number of each core photo found in one or more photo XML files
        ' to COREPIC.
        Dim XmlDoc As XmlDocument = New XmlDocument
        Dim sTxt As String
        Dim XmlFiles() As String
        Dim i As Integer
        Dim fInfo As System.IO.FileInfo
        Dim Xmlnodes As XmlNode
        Dim Xmlnodel As XmlNodeList
        Dim Xmlnode As XmlNode
        Dim Xmlroot As XmlElement

        Try
            If fName.Contains(",") Then
                ' A comma-separated list names several files, one per media disk; SdfFileAdd
                ' builds such a list for multi-disk deliveries.
                XmlFiles = fName.Split(",")
            Else
                ReDim XmlFiles(0)
                XmlFiles(0) = fName
            End If

            For i = 0 To XmlFiles.Length - 1
                fInfo = New System.IO.FileInfo(XmlFiles(i))
                ' Paths that do not exist are skipped without error.
                If fInfo.Exists Then
                    XmlDoc = New XmlDocument
                    XmlDoc.XmlResolver = Nothing
                    XmlDoc.Load(XmlFiles(i))
                    Xmlroot = XmlDoc.DocumentElement
                    Xmlnodes = Xmlroot.SelectSingleNode(".")
                    ' Only direct children of the root element count as photo entries.
                    Xmlnodel = Xmlroot.SelectNodes("./デジタルコア写真情報")
                    For Each Xmlnode In Xmlnodel
                        sTxt = Xmlnode.SelectSingleNode("./ボーリング連番").InnerText
                        ' Grows COREPIC by one element. If COREPIC is Nothing, UBound throws and
                        ' the Catch ends the read, so callers reset it with ReDim COREPIC(-1)
                        ' first. For example, two photo nodes with serial "3" give {3, 3}, and
                        ' bore 3 later gets a photo count of 2.
                        ReDim Preserve COREPIC(UBound(COREPIC) + 1)
                        COREPIC(UBound(COREPIC)) = Val(sTxt)
                    Next
                    XmlDoc = Nothing
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub

    'XmlRead用Readerの作成
    Public Function XnlCreate(ByVal fName As String) As XmlReader
        ' Returns an open reader configured like XmlIndexRead's. The caller owns it; XmlRead
        ' closes it once it returns False, and SdfFileAdd closes it if the transform fails.
        Dim xmlSet As XmlReaderSettings
        Dim rd As XmlReader

        xmlSet = New XmlReaderSettings
        xmlSet.ProhibitDtd = False
        xmlSet.XmlResolver = Nothing
        rd = XmlReader.Create(fName, xmlSet)

        Return rd
    End Function

    'Xmlより情報を取得
    Public Function XmlRead(ByVal reader As XmlReader) As Boolean
        ' Each True result leaves one boring record in ElemName1 column 2. A record is complete
        ' once the next ClassName1 start tag is reached while the name row is filled. The first
        ' call passes the first such tag with the name still blank, reads that record's children,
        ' and returns at the second tag. The last record returns True at end of file because
        ' isStart was set. The following call reads nothing, closes the reader and returns False.
        Dim i As Integer
        Dim sTxt As String = ""
        Dim isStart As Boolean

        ' Only the name row is reset between records; any other row keeps the previous record's
        ' value when a record lacks that element.
        ElemName1(0, 2) = ""
        isStart = False

        While reader.Read
            If reader.IsStartElement Then
                For i = 0 To UBound(ElemName1)
                    If reader.Name = ElemName1(i, 0) Then
                        sTxt = ""
                        ' An empty element stores "" instead of reading content.
                        If Not reader.IsEmptyElement Then
                            reader.Read()
                            reader.IsStartElement()
                            sTxt = reader.ReadString
                        End If
                        ElemName1(i, 2) = sTxt
                        isStart = True
                        Exit For
                    End If
                Next
                ' The matching loop above has already run for this tag, so the check here is
                ' whether the record before it is complete.
                If reader.Name = ClassName1 Then
                    If ElemName1(0, 2) <> "" Then
                        Return True
                    End If
                End If
            End If
        End While
        If isStart Then
            Return True
        End If
        ' The reader is closed only on the False path; a True result leaves it open for the next
        ' call.
        reader.Close()

        Return False
    End Function

    'SDFファイルの内容を読み、表示する
    Private Sub SdfFileRead(ByVal sdfFilePath As String)

        ' Lists the delivery records of one SDF file in DataGridView2, one row per feature.
        Dim fInfo As System.IO.FileInfo = New System.IO.FileInfo(sdfFilePath)

        ' プロバイダー取得
        Dim sProvider As String = "OSGeo.SDF.3.4"

        ' SDFファイル生成・接続オブジェクト
        Dim oConnection As OSGeo.FDO.Connections.IConnection
        ' 接続マネージャーオブジェクト
        Dim oConnectionManager As OSGeo.FDO.IConnectionManager

        oConnectionManager = OSGeo.FDO.ClientServices.FeatureAccessManager.GetConnectionManager()
        oConnection = oConnectionManager.CreateConnection(sProvider)

        Dim oProperties As OSGeo.FDO.Connections.IConnectionPropertyDictionary = oConnection.ConnectionInfo.ConnectionProperties
        oProperties.SetProperty("File", sdfFilePath)

        ' データストア操作
        If oConnection.Open() = OSGeo.FDO.Connections.ConnectionState.ConnectionState_Open Then
            ' レコードの読み込み
            Dim oSelect As OSGeo.FDO.Commands.Feature.ISelect
            oSelect = oConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_Select)

            Dim oReader As OSGeo.FDO.Commands.Feature.IFeatureReader

            ' The class name is built in the same way as in SdfCreate, for example
            ' "スキーマ1:電子納品情報_FDO_1".
            oSelect.SetFeatureClassName(SchemaName & Format(SchemaNo) & ":" & ClassName2 & "_" & Mid(fInfo.Name, 1, Len(fInfo.Name) - 4))

            oReader = oSelect.Execute()
            Dim iRow As Integer = 0
            Dim iMax As Integer = 1
            Dim iCount As Integer = 1
            Dim iId As Integer

            Dim sValue As String

            DataGridView2.RowCount = 5
            While oReader.ReadNext()
                ' The grid starts at 5 rows and grows by one whenever a record would go past the
                ' last row.
                If DataGridView2.RowCount < (iRow + 1) Then
                    DataGridView2.RowCount = (iRow + 1)
                End If
                sValue = oReader.GetString("業務名称")
                DataGridView2.Rows(iRow).Cells(0).Value = sValue

                sValue = oReader.GetString("業務略称")
                DataGridView2.Rows(iRow).Cells(1).Value = sValue
                ' iCount and iMax are never changed in the loop, so every row here shows "1/1".
                DataGridView2.Rows(iRow).Cells(2).Value = Format(iCount) & "/" & Format(iMax)

                sValue = oReader.GetString("path")
                DataGridView2.Rows(iRow).Cells(3).Value = sValue

                'id（コネクト用）
                iId = oReader.GetInt32("id")
                DataGridView2.Rows(iRow).Cells(4).Value = iId
                ' Only rows added by the growth step lack a header number, so those are the rows
                ' numbered here.
                If DataGridView2.Rows(iRow).HeaderCell.Value = "" Then
                    DataGridView2.Rows(iRow).HeaderCell.Value = (iRow + 1).ToString()
                End If
                iRow += 1
            End While

            oReader.Close()

            oConnection.Close()
        Else
            Response.Write(sdfFilePath & " との接続に失敗しました。")
        End If

    End Sub

    ''' <summary>
    ''' Reads one file's delivery records into IMPList as ImpData tagged with iSdf, which is its
    ''' index in SDFList.
    ''' </summary>
    Private Sub SetImpData(ByVal sdfFilePath As String, ByVal iSdf As Integer)
        Dim impDat As ImpData

        ' プロバイダー取得
        Dim sProvider As String = "OSGeo.SDF.3.4"

        ' SDFファイル生成・接続オブジェクト
        Dim oConnection As OSGeo.FDO.Connections.IConnection
        ' 接続マネージャーオブジェクト
        Dim oConnectionManager As OSGeo.FDO.IConnectionManager

        oConnectionManager = OSGeo.FDO.ClientServices.FeatureAccessManager.GetConnectionManager()
        oConnection = oConnectionManager.CreateConnection(sProvider)

        'ファイル名取得
        Dim FileInfo1 As System.IO.FileInfo
        FileInfo1 = New System.IO.FileInfo(sdfFilePath)

        Dim oProperties As OSGeo.FDO.Connections.IConnectionPropertyDictionary = oConnection.ConnectionInfo.ConnectionProperties
        oProperties.SetProperty("File", sdfFilePath)

        ' データストア操作
        If oConnection.Open() = OSGeo.FDO.Connections.ConnectionState.ConnectionState_Open Then
            ' レコードの読み込み
            Dim oSelect As OSGeo.FDO.Commands.Feature.ISelect
            oSelect = oConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_Select)

            Dim oReader As OSGeo.FDO.Commands.Feature.IFeatureReader

            ' Same class-name rule as SdfFileRead, using SchemaNo.
            oSelect.SetFeatureClassName(SchemaName & Format(SchemaNo) & ":" & ClassName2 & "_" & Mid(FileInfo1.Name, 1, Len(FileInfo1.Name) - 4))

            oReader = oSelect.Execute()

            Dim iMax As Integer = 1
            Dim iCount As Integer = 1

            ' This also resets DataGridView2 to 5 rows, even though nothing is written to the grid
            ' here.
            DataGridView2.RowCount = 5
            While oReader.ReadNext()
                impDat.Name = oReader.GetString("業務名称")
                impDat.sName = oReader.GetString("業務略称")

                ' The media fields are stored as strings and converted to Integer on assignment,
                ' so "2" and "3" give a Count of "2/3".
                iCount = oReader.GetString("メディア番号")
                iMax = oReader.GetString("メディア総枚数")

                impDat.Count = Format(iCount) & "/" & Format(iMax)

                impDat.fPath = oReader.GetString("path")
                ' A multi-disk record stores several paths joined by commas, and only the first,
                ' which is this record's own folder, is kept; "a\,b\" becomes "a\".
                If impDat.fPath.Contains(",") Then
                    impDat.fPath = impDat.fPath.Remove(impDat.fPath.IndexOf(","))
                End If

                impDat.id = oReader.GetInt32("id")
                impDat.SdfId = iSdf
                IMPList.Add(impDat)
            End While

            oReader.Close()

            oConnection.Close()
        Else
            Response.Write(sdfFilePath & " との接続に失敗しました。")
        End If
    End Sub

    ''' <summary>
    ''' Moves the entries of file SdfId from IMPList into DataGridView2, after any rows that already
    ''' hold a name.
    ''' </summary>
    Private Sub ShowImpData(ByVal SdfId As Integer)
        Dim cnt As Integer = 0
        Dim nomal_cnt As Integer
        Dim impDat As ImpData
        Dim icnt, ilen, irow As Integer

        ilen = -1
        icnt = 0
        irow = 0

        ' irow counts the rows that already have a name, so new entries are written from that row
        ' down.
        For nomal_cnt = 0 To (DataGridView2.RowCount - 1)
            If Not DataGridView2.Rows(nomal_cnt).Cells(0).Value = "" Then
                irow += 1
            End If
        Next

        For Each impDat In IMPList
            If impDat.SdfId = SdfId Then
                Call ShowImpDataToDGV(impDat, irow + icnt)
                ' ilen records the IMPList index of the first match, and icnt counts the matches.
                If ilen = -1 Then
                    ilen = cnt
                End If
                icnt += 1
            End If
            cnt += 1
        Next

        If icnt > 0 Then
            ' Removes icnt entries starting at ilen, which assumes this file's entries sit next to
            ' each other in IMPList. For example, with A0, A1 (file 0) and B0 (file 1) and an
            ' empty grid, ShowImpData(0) writes rows 0 and 1 and leaves only B0 in the list.
            IMPList.RemoveRange(ilen, icnt)
        End If
    End Sub

    ''' <summary>
    ''' Writes one entry into row irow, first adding a row and numbering its header when irow is
    ''' past the end.
    ''' </summary>
    Private Sub ShowImpDataToDGV(ByVal ImpDat As ImpData, ByVal irow As Integer)
        If DataGridView2.RowCount < (irow + 1) Then
            DataGridView2.RowCount = (irow + 1)
            DataGridView2.Rows(DataGridView2.RowCount - 1).HeaderCell.Value = CStr(DataGridView2.RowCount)
        End If
        DataGridView2.Rows(irow).Cells(0).Value = ImpDat.Name
        DataGridView2.Rows(irow).Cells(1).Value = ImpDat.sName
        DataGridView2.Rows(irow).Cells(2).Value = ImpDat.Count
        DataGridView2.Rows(irow).Cells(3).Value = ImpDat.fPath
        DataGridView2.Rows(irow).Cells(4).Value = ImpDat.id
        DataGridView2.Rows(irow).Selected = True
    End Sub

    ''' <summary>
    ''' Copies every grid row that has a name back into IMPList tagged with Sdfid. Callers clear
    ''' DataGridView2 straight afterwards, so each entry is held in only one place.
    ''' </summary>
    Private Sub SaveImpData(ByVal Sdfid As Integer)
        Dim irow As Integer
        Dim impDat As ImpData

        For irow = 0 To (DataGridView2.RowCount - 1)
            If Not DataGridView2.Rows(irow).Cells(0).Value = "" Then
                impDat = New ImpData
                impDat.Name = DataGridView2.Rows(irow).Cells(0).Value
                impDat.sName = DataGridView2.Rows(irow).Cells(1).Value
                impDat.Count = DataGridView2.Rows(irow).Cells(2).Value
                impDat.fPath = DataGridView2.Rows(irow).Cells(3).Value
                impDat.id = DataGridView2.Rows(irow).Cells(4).Value
                impDat.SdfId = Sdfid
                IMPList.Add(impDat)
            End If
        Next
    End Sub

    'SDFファイルの内容を読み、格納する
    Private Function SdfFileAdd(ByVal sdfFilePath As String) As Boolean

        ' Rebuilds an emptied SDF file from the rows of DataGridView2: each row's boring XML
        ' becomes boring features, and each row becomes one delivery feature with 電子納品情報ID equal
        ' to its 1-based position. It returns False when the transform fails or an exception is
        ' reported, and otherwise returns True once the connection has opened.
        Dim iZone As Integer
        Dim iCount As Integer
        Dim iCount1 As Integer
        Dim dValue As New Global.Utility.CMath.DmsValue
        Dim dValue1 As New Global.Utility.CMath.DmsValue
        Dim pos1 As New Global.Utility.CMath.Vector3D
        Dim bReturn As Boolean
        Dim fInfo As System.IO.FileInfo
        Dim i As Integer
        Dim iPicCount As Integer
        Dim iPic As Integer
        Dim sPropName As String

        Try
            bReturn = False
            fInfo = New System.IO.FileInfo(sdfFilePath)
            sdfFilePath = fInfo.FullName

            ' プロバイダー取得
            Dim sProvider As String = "OSGeo.SDF.3.4"

            ' SDFファイル生成・接続オブジェクト
            Dim oConnection As OSGeo.FDO.Connections.IConnection
            ' 接続マネージャーオブジェクト
            Dim oConnectionManager As OSGeo.FDO.IConnectionManager

            oConnectionManager = OSGeo.FDO.ClientServices.FeatureAccessManager.GetConnectionManager()
            oConnection = oConnectionManager.CreateConnection(sProvider)

            Dim oProperties As OSGeo.FDO.Connections.IConnectionPropertyDictionary = oConnection.ConnectionInfo.ConnectionProperties
            oProperties.SetProperty("File", sdfFilePath)

            ' データストア操作
            If oConnection.Open() = OSGeo.FDO.Connections.ConnectionState.ConnectionState_Open Then

                'FDOジオメトリの元になる GeometryFactoryを生成
                Dim geometryFactory As New OSGeo.FDO.Geometry.FgfGeometryFactory()

                Dim iMediaimax As ArrayList
                iMediaimax = New ArrayList

                ' Collects the indexes of rows whose Count is not "1/1", which are the disks of a
                ' multi-disk delivery; Button_Update lets only one such delivery through.
                For iCount = 0 To DataGridView2.RowCount - 1

                    If Not DataGridView2.Rows(iCount).Cells(2).Value = "" Then
                        If DataGridView2.Rows(iCount).Cells(2).Value <> "1/1" Then iMediaimax.Add(iCount)
                    End If

                Next

                ' IdNo restarts at 1 and rises by one per row written, so the IDs follow grid
                ' order.
                IdNo = 1
                For iCount = 0 To DataGridView2.RowCount - 1

                    ' Writing stops at the first row without a path, so rows after a gap are not
                    ' stored.
                    If Trim(DataGridView2.Rows(iCount).Cells(3).Value) = "" Then
                        Exit For
                    End If

                    ' Fills ElemName2 from this row's index file; the entries below then override
                    ' the id and short name.
                    XmlIndexRead(DataGridView2.Rows(iCount).Cells(3).Value + XmlIndexFile)

                    ElemName2(0, 2) = Format(IdNo)

                    ' The short name comes from grid column 1 rather than from the index file.
                    ElemName2(2, 2) = DataGridView2.Rows(iCount).Cells(1).Value
                    ' Without a boring XML file the row still gets its delivery record, but no
                    ' boring features.
                    If System.IO.File.Exists(DataGridView2.Rows(iCount).Cells(3).Value + XmlBoringFile) Then

                        Dim Xmlreader As XmlReader
                        Xmlreader = XnlCreate(DataGridView2.Rows(iCount).Cells(3).Value + XmlBoringFile)
                        ' Starts this row with an empty photo list, which XmlPicRead requires.
                        ReDim COREPIC(-1)
                        ' A single-disk row reads only its own photo file. Any other row reads the
                        ' photo files of every multi-disk row, for example
                        ' "p2\BORING\PIC\COREPIC.XML,p3\BORING\PIC\COREPIC.XML", so photos on
                        ' other disks are counted too.
                        If DataGridView2.Rows(iCount).Cells(2).Value = "1/1" Then
                            'コア写真をリードする
                            XmlPicRead(DataGridView2.Rows(iCount).Cells(3).Value + XmlPicFile)

                        Else
                            Dim strMedia As String = ""

                            For i = 0 To iMediaimax.Count - 1
                                strMedia &= DataGridView2.Rows(iMediaimax(i)).Cells(3).Value + XmlPicFile & ","
                            Next
                            ' Drops the comma left after the last path.
                            If strMedia.EndsWith(",") Then
                                strMedia = strMedia.Remove(strMedia.Length - 1)
                            End If

                            XmlPicRead(strMedia)


                        End If

                        ' Each pass of the loop below inserts one boring feature from the record
                        ' that XmlRead has just completed.
                        sPropName = ""
                        Do While XmlRead(Xmlreader)
                            '追加を行う
                            ' フィーチャーコネクション作成
                            Dim oCommand As OSGeo.FDO.Commands.Feature.IInsert = oConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_Insert)

                            ' クラス名設定
                            oCommand.SetFeatureClassName("スキーマ1:ボーリング情報_" + Mid(fInfo.Name, 1, Len(fInfo.Name) - 4))


                            ' The longitude and latitude parts default to 0 for each record when
                            ' the record does not supply them.
                            Dim iKeido As Integer = 0
                            Dim iKeidoMin As Integer = 0
                            Dim dKeidoByou As Double = 0
                            Dim iIdo As Integer = 0
                            Dim iIdoMin As Integer = 0
                            Dim dIdoByou As Double = 0

                            For i = 0 To UBound(ElemName1)

                                ' Geometry and the two coordinate rows are skipped here because
                                ' they are computed from the transform after the loop.
                                If ElemName1(i, 0) = "ジオメトリ" Then Continue For
                                If ElemName1(i, 0) = "東座標" Then Continue For
                                If ElemName1(i, 0) = "北座標" Then Continue For

                                sPropName = ElemName1(i, 0)

                                Dim sValue2 As String = ""
                                ' The business names come from the index file in ElemName2, not
                                ' from the boring XML.
                                If sPropName = "業務名称" Then
                                    sValue2 = ElemName2(1, 2)
                                    Dim oValue As OSGeo.FDO.Expression.StringValue
                                    oValue = New OSGeo.FDO.Expression.StringValue(sValue2)

                                    oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue(sPropName, oValue))
                                ElseIf sPropName = "業務略称" Then
                                    sValue2 = ElemName2(2, 2)
                                    Dim oValue As OSGeo.FDO.Expression.StringValue
                                    oValue = New OSGeo.FDO.Expression.StringValue(sValue2)

                                    oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue(sPropName, oValue))
                                ElseIf sPropName = "受注者名" Then
                                    sValue2 = ElemName2(3, 2)
                                    Dim oValue As OSGeo.FDO.Expression.StringValue
                                    oValue = New OSGeo.FDO.Expression.StringValue(sValue2)

                                    oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue(sPropName, oValue))
                                ElseIf sPropName = "電子納品情報ID" Then
                                    Dim oValue As OSGeo.FDO.Expression.Int32Value
                                    oValue = New OSGeo.FDO.Expression.Int32Value(IdNo)
                                    oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue(sPropName, oValue))
                                ElseIf sPropName = "コア写真枚数" Then
                                    ' Counts the photos whose serial matches this bore's serial in
                                    ' row 12. That row comes after this one in ElemName1, but
                                    ' XmlRead has already filled the whole record.
                                    iPicCount = 0
                                    For iPic = 0 To UBound(COREPIC)
                                        If COREPIC(iPic) = Val(ElemName1(12, 2)) Then iPicCount += 1
                                    Next
                                    Dim oValue As OSGeo.FDO.Expression.Int32Value
                                    oValue = New OSGeo.FDO.Expression.Int32Value(iPicCount)
                                    oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue(sPropName, oValue))
                                Else
                                    If sPropName = "ジオメトリ" Then Continue For
                                    If sPropName = "東座標" Then Continue For
                                    If sPropName = "北座標" Then Continue For
                                    sValue2 = ElemName1(i, 2)

                                    Dim sType As String = ElemName1(i, 1)
                                    If sType = "0" Then
                                        If sPropName = "測地系" Then
                                            ' A value of "0" stores one label and any other value
                                            ' stores the other; iZone keeps the numeric value for
                                            ' the transform, so "1" gives 1.
                                            If sValue2 = "0" Then
                                                Dim oValue As OSGeo.FDO.Expression.StringValue
                                                oValue = New OSGeo.FDO.Expression.StringValue("旧測地系")
                                                oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue(sPropName, oValue))
                                            Else
                                                Dim oValue As OSGeo.FDO.Expression.StringValue
                                                oValue = New OSGeo.FDO.Expression.StringValue("新測地系")
                                                oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue(sPropName, oValue))
                                            End If
                                            iZone = Val(sValue2)
                                        Else
                                            Dim oValue As OSGeo.FDO.Expression.StringValue
                                            oValue = New OSGeo.FDO.Expression.StringValue(sValue2)
                                            oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue(sPropName, oValue))
                                            ' Each degree, minute and second value is stored as
                                            ' text and is also kept for the transform.
                                            If sPropName = "経度_度" Then
                                                iKeido = Val(sValue2)
                                            ElseIf sPropName = "経度_分" Then
                                                iKeidoMin = Val(sValue2)
                                            ElseIf sPropName = "経度_秒" Then
                                                dKeidoByou = Val(sValue2)
                                            ElseIf sPropName = "緯度_度" Then
                                                iIdo = Val(sValue2)
                                            ElseIf sPropName = "緯度_分" Then
                                                iIdoMin = Val(sValue2)
                                            ElseIf sPropName = "緯度_秒" Then
                                                dIdoByou = Val(sValue2)
                                            End If
                                        End If
                                    ElseIf sType = "1" Then
                                        ' Val turns non-numeric text into 0 for Int32 and Double
                                        ' properties alike.
                                        Dim oValue As OSGeo.FDO.Expression.Int32Value
                                        oValue = New OSGeo.FDO.Expression.Int32Value(Val(sValue2))
                                        oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue(sPropName, oValue))
                                    ElseIf sType = "2" Then
                                        Dim oValue As OSGeo.FDO.Expression.DoubleValue
                                        oValue = New OSGeo.FDO.Expression.DoubleValue(Val(sValue2))
                                        oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue(sPropName, oValue))
                                    End If
                                End If
                            Next

                            ' dValue carries latitude and dValue1 carries longitude, both as
                            ' degrees, minutes and seconds.
                            dValue.Degree = iIdo
                            dValue.Minute = iIdoMin
                            dValue.Second = dIdoByou
                            dValue1.Degree = iKeido
                            dValue1.Minute = iKeidoMin
                            dValue1.Second = dKeidoByou

                            Dim Transform1 As Object = New GBoringConv.Utility.Transformer
                            ' The call is late-bound through Object. On False the reader and
                            ' connection are closed and the method returns False, while features
                            ' already inserted stay in the file.
                            If (Transform1.GetXYZOnWorkSpace(dValue, dValue1, iZone, pos1) = False) Then
                                Xmlreader.Close()
                                oConnection.Close()
                                Return False
                            End If

                            ' pos1.X is stored as 東座標 and pos1.Y as 北座標.
                            Dim oValue5 As OSGeo.FDO.Expression.DoubleValue
                            oValue5 = New OSGeo.FDO.Expression.DoubleValue(pos1.X)
                            oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue("東座標", oValue5))

                            Dim oValue6 As OSGeo.FDO.Expression.DoubleValue
                            oValue6 = New OSGeo.FDO.Expression.DoubleValue(pos1.Y)
                            oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue("北座標", oValue6))

                            '図形を作成する処理
                            'SRID情報を含むジオメトリを作成する
                            'SDFだと、レコード単位でSRIDを設定できないため、このサンプルではSRIDを無視しているが
                            'PostGISで実行したい場合にはSRIDの設定は必須
                            'FDOでのジオメトリの生成方法については、以下のドキュメントを参照
                            '「FDO起動ガイド」の「第1章 FDO起動ガイド」の「FDOを使ったプログラミングの方法」の「FDOジオメトリの生成」“
                            '「FDO起動ガイド」の「第1章 FDO起動ガイド」の「FDOを使ったプログラミングの方法」の「FDOのジオメトリをバイト配列に変換」
                            '「FDO起動ガイド」の「第1章 FDO起動ガイド」の「FDOを使ったプログラミングの方法」の「FDOジオメトリ（点）の読み込み」”
                            Dim geometryPosition As OSGeo.FDO.Geometry.IDirectPosition
                            Dim geometryPoint As OSGeo.FDO.Geometry.IPoint
                            Dim geometryValue As OSGeo.FDO.Expression.GeometryValue

                            ' The same X and Y form a point, which is stored in FGF form as the
                            ' feature geometry.
                            geometryPosition = geometryFactory.CreatePositionXY(pos1.X, pos1.Y)
                            geometryPoint = geometryFactory.CreatePoint(geometryPosition)

                            geometryValue = New OSGeo.FDO.Expression.GeometryValue(geometryFactory.GetFgf(geometryPoint))

                            oCommand.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue("ジオメトリ", geometryValue))

                            ' レコードの登録処理のコマンドオブジェクト生成
                            oCommand.Execute()
                        Loop
                    End If

                    '電子納品情報の追加
                    If DataGridView2.Rows(iCount).Cells(2).Value = "1/1" Then
                        ' A single-disk row stores its own folder.
                        ElemName2(4, 2) = DataGridView2.Rows(iCount).Cells(3).Value
                    Else
                        ElemName2(4, 2) = DataGridView2.Rows(iCount).Cells(3).Value
                        ' A multi-disk row stores its own folder first, then the other disks'
                        ' folders, joined by commas; SetImpData later keeps only the first of
                        ' these.
                        For iCount1 = 0 To iMediaimax.Count - 1
                            If Not iMediaimax(iCount1) = iCount Then
                                ElemName2(4, 2) &= "," & DataGridView2.Rows(iMediaimax(iCount1)).Cells(3).Value
                            End If
                        Next
                    End If

                    Dim sMed As String
                    sMed = DataGridView2.Rows(iCount).Cells(2).Value
                    ' Splits Count at "/", so "2/3" stores "2" as the media number and "3" as the
                    ' total.
                    ElemName2(5, 2) = sMed.Remove(sMed.IndexOf("/"))
                    ElemName2(6, 2) = sMed.Remove(0, sMed.IndexOf("/") + 1)

                    ' フィーチャーコネクション作成
                    Dim oCommand1 As OSGeo.FDO.Commands.Feature.IInsert = oConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_Insert)

                    ' クラス名設定
                    oCommand1.SetFeatureClassName("スキーマ1:電子納品情報_" + Mid(fInfo.Name, 1, Len(fInfo.Name) - 4))

                    ' プロパティ設定
                    For i = 0 To UBound(ElemName2)
                        ' Every row without code "2" is inserted as a StringValue, including the
                        ' media number and total.
                        If Not ElemName2(i, 1) = "2" Then
                            sPropName = ElemName2(i, 0)

                            Dim sValue2 As String = ElemName2(i, 2)

                            Dim oValue As OSGeo.FDO.Expression.StringValue
                            oValue = New OSGeo.FDO.Expression.StringValue(sValue2)

                            oCommand1.PropertyValues.Add(New OSGeo.FDO.Commands.PropertyValue(sPropName, oValue))
                        End If
                    Next

                    ' レコードの登録処理のコマンドオブジェクト生成
                    oCommand1.Execute()

                    ' Advances to the ID for the next grid row.
                    IdNo += 1
                Next
                oConnection.Close()
                bReturn = True
            Else
                Response.Write(sdfFilePath & " との接続に失敗しました。")
            End If

            Return bReturn
        Catch ex As Exception
            MsgBox("SDFファイルを更新できませんでした。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "SDFファイルの更新")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens the file and deletes the features of both classes. No filter is set, so every feature
    ''' is removed, and SdfFileAdd can then rebuild the file from the grid.
    ''' </summary>
    Private Sub SdfFileDelete(ByVal sdfFilePath As String)

        Dim fInfo As System.IO.FileInfo = New System.IO.FileInfo(sdfFilePath)
        sdfFilePath = fInfo.FullName

        Dim sProvider As String = "OSGeo.SDF.3.4"
        Dim oConnection As OSGeo.FDO.Connections.IConnection
        ' 接続マネージャーオブジェクト
        Dim oConnectionManager As OSGeo.FDO.IConnectionManager
        oConnectionManager = OSGeo.FDO.ClientServices.FeatureAccessManager.GetConnectionManager()
        oConnection = oConnectionManager.CreateConnection(sProvider)

        Dim oProperties As OSGeo.FDO.Connections.IConnectionPropertyDictionary = oConnection.ConnectionInfo.ConnectionProperties
        oProperties.SetProperty("File", sdfFilePath)

        ' データストア操作
        If oConnection.Open() = OSGeo.FDO.Connections.ConnectionState.ConnectionState_Open Then

            ' レコードの削除
            Dim deleteCommand1 As OSGeo.FDO.Commands.Feature.IDelete
            Dim deleteCommand2 As OSGeo.FDO.Commands.Feature.IDelete

            ' SdfFileAdd resets IdNo to 1 before it uses it.
            IdNo = DataGridView2.CurrentRow.Index + 1

            'ボーリング情報削除
            deleteCommand1 = oConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_Delete)

            deleteCommand1.SetFeatureClassName("スキーマ1:ボーリング情報_" & Mid(fInfo.Name, 1, Len(fInfo.Name) - 4))
            deleteCommand1.Execute()

            '電子納品情報削除
            deleteCommand2 = oConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_Delete)

            ' クラス名設定
            deleteCommand2.SetFeatureClassName("スキーマ1:電子納品情報_" & Mid(fInfo.Name, 1, Len(fInfo.Name) - 4))
            deleteCommand2.Execute()

            oConnection.Close()
        End If
    End Sub

    Private Function SdfFileConnect(ByVal sdfFilePath As String) As Boolean
        Dim fInfo As System.IO.FileInfo
        Dim bReturn As Boolean

        Try
            Dim tmp_sdf As String
            Dim tmp_sdf1 As String
            bReturn = False
            fInfo = New System.IO.FileInfo(sdfFilePath)

            ' プロバイダー取得
            Dim sProvider As String = "OSGeo.SDF.3.4"

            ' SDFファイル生成・接続オブジェクト
            Dim oConnection As OSGeo.FDO.Connections.IConnection
            ' 接続マネージャーオブジェクト
            Dim oConnectionManager As OSGeo.FDO.IConnectionManager

            oConnectionManager = OSGeo.FDO.ClientServices.FeatureAccessManager.GetConnectionManager()
            oConnection = oConnectionManager.CreateConnection(sProvider)

            Dim oProperties As OSGeo.FDO.Connections.IConnectionPropertyDictionary = oConnection.ConnectionInfo.ConnectionProperties
            oProperties.SetProperty("File", sdfFilePath)

            ' データストア操作
            If oConnection.Open() = OSGeo.FDO.Connections.ConnectionState.ConnectionState_Open Then

                Dim rid As OSGeo.MapGuide.MgResourceIdentifier
                ' Splits the path into the folder, with its trailing backslash, and the file name,
                ' so "db\FDO_1.sdf" gives "db\" and "FDO_1.sdf", and CFName becomes "FDO_1".
                tmp_sdf = sdfFilePath.Remove(sdfFilePath.LastIndexOf("\") + 1)
                tmp_sdf1 = sdfFilePath.Remove(0, sdfFilePath.LastIndexOf("\") + 1)
                Connection.CFName = tmp_sdf1.Remove(tmp_sdf1.LastIndexOf("."))
                ' Connection.ConnectToSdfFile returns the resource identifier that is then passed
                ' to Connection.AddAllToMap.
                rid = Connection.ConnectToSdfFile(tmp_sdf, tmp_sdf1, False)
                Connection.AddAllToMap(rid)
                oConnection.Close()
                bReturn = True

                'ファイルがある場合は消す。
                Dim SupportPath As String
                ' Deletes any files in the support path named after CFName, for example
                ' "FDO_1.FeatureSource" and "ボーリング情報_FDO_1.layer".
                SupportPath = Set_BaseMap.GetSupportPath

                If System.IO.File.Exists(SupportPath + Connection.CFName + ".FeatureSource") Then
                    System.IO.File.Delete(SupportPath + Connection.CFName + ".FeatureSource")
                End If
                If System.IO.File.Exists(SupportPath + ClassName1 + "_" + Connection.CFName + ".layer") Then
                    System.IO.File.Delete(SupportPath + ClassName1 + "_" + Connection.CFName + ".layer")
                End If
                If System.IO.File.Exists(SupportPath + ClassName2 + "_" + Connection.CFName + ".layer") Then
                    System.IO.File.Delete(SupportPath + ClassName2 + "_" + Connection.CFName + ".layer")
                End If


            Else
                Response.Write(sdfFilePath & " との接続に失敗しました。")
            End If
            Return bReturn
        Catch ex As Exception
            ' Any exception, including one from the map calls, makes the method return False.
            Return False
        End Try
    End Function

    Private Sub Button_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Close.Click
        Me.Close()
    End Sub

    Private Sub Button_Create_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Create.Click
        Dim i As Integer
        Dim fPath As String
        Dim j As Integer
        Dim fName As String
        Dim dRet As System.Windows.Forms.DialogResult

        Try
            fPath = ""
            If SDFList.Count > 0 Then
                ' The save dialog starts in the folder of the first connected file, when one
                ' exists.
                fPath = SDFList(0).Remove(SDFList(0).LastIndexOf("\"))
            End If

            '空いている番号を検索
            For i = 0 To DataGridView1.RowCount - 1
                ' i stops at the first blank row, or equals RowCount when every row is filled.
                If Trim(DataGridView1.Rows(i).Cells(0).Value) = "" Then
                    Exit For
                End If
            Next

            If i = 0 Then
                j = 1
            Else
                ' Reads the number after the prefix in the last filled row: "FDO_3.sdf" gives
                ' Val("3.sdf") = 3, so j = 4.
                j = Val(Mid(DataGridView1.Rows(i - 1).Cells(0).Value, Len(SdfFile) + 1)) + 1
            End If

            With SaveFileDialog1
                .Title = "ボーリングDBの作成"
                .Filter = "ボーリングDB(*.sdf)|*.sdf"
                .FileName = ""
                .InitialDirectory = fPath

                '「ダイアログを表示する」
                dRet = .ShowDialog()
                If dRet = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                'ОKボタンがクリックされたとき
                fName = .FileName
            End With

            ' A path that is already in the list is refused; the comparison is an exact string
            ' match.
            If SDFList.Contains(fName) Then
                MsgBox("接続中のファイルと同じファイルは作成できません。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
            End If

            ' The order matters. The shown list is saved under the old row before SetForm rebuilds
            ' the grid. The new file is added last and is not re-sorted, so its row, the last one
            ' filled, is made current. SchemaNo is set to 1 before SdfCreate names the schema.
            SDFList.Add(fName)
            Call SaveImpData(iCurrentRow)
            Call SetForm()
            DataGridView1.CurrentCell = DataGridView1.Rows(SDFList.Count - 1).Cells(0)
            iCurrentRow = DataGridView1.CurrentRow.Index
            Call ClearCell(DataGridView2)
            SchemaNo = 1
            IdNo = 1

            ' The new file is created empty; its grid starts blank until entries are added.
            Call SdfCreate(fName)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Add.Click
        Dim i As Integer
        Dim iRow As Integer
        Dim ImpDat As ImpData
        Dim dRet As System.Windows.Forms.DialogResult


        Try
            ' A file row must be selected before a delivery folder can be attached to it.
            If DataGridView1.CurrentCell.Value = "" Then
                MsgBox("SDFファイル名が未入力です。", MsgBoxStyle.Exclamation, "ファイルエラー")
                Exit Sub
            End If

            With OpenFileDialog1
                .Filter = "電子納品ファイル(INDEX_D.XML)|INDEX_D.XML"
                .FileName = "INDEX_D.XML"
                '「ダイアログを表示する」
                dRet = .ShowDialog()
                If dRet = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                'ОKボタンがクリックされたとき

                IndexPath = .FileName.Remove(.FileName.LastIndexOf("\") + 1)
                ' IndexPath keeps the trailing backslash, so the constants can be appended to it
                ' directly.
                XmlFilePath = IndexPath
            End With

            iRow = -1
            For i = 0 To (DataGridView2.RowCount - 1)
                If Trim(DataGridView2.Rows(i).Cells(0).Value) <> "" Then
                    iRow += 1
                End If
            Next

            ' Fills ElemName2 from the chosen index file; its name and media fields become the new
            ' entry.
            XmlIndexRead(IndexPath + XmlIndexFile)

            ImpDat.SdfId = DataGridView1.CurrentRow.Index
            ImpDat.Name = ElemName2(1, 2)
            ImpDat.sName = ""
            ' The media number and total from the index file give Count, for example "1/2".
            ImpDat.Count = ElemName2(5, 2) & "/" & ElemName2(6, 2)
            ImpDat.fPath = IndexPath
            ImpDat.id = Format(IdNo)
            IMPList.Add(ImpDat)

            ' The current file's other entries are already in the grid, so ShowImpData places the
            ' new entry after them and removes it from IMPList.
            Call ShowImpData(DataGridView1.CurrentRow.Index)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Update.Click
        Dim bRet As Boolean
        Dim i As Integer
        Dim iMax As Integer
        Dim iMaxCnt As Integer
        Dim sName As String
        Dim sName1 As String
        Dim dRet As System.Windows.Forms.DialogResult

        Try
            ' The SDF file of the selected row is the one rebuilt.
            sName = SDFList(DataGridView1.CurrentRow.Index)
            iMax = 0
            iMaxCnt = 0
            sName1 = ""
            ' Checks the multi-disk rows. The first row that is not "1/1" sets the expected total
            ' and name, and every such row must share that name, otherwise the method exits
            ' without a message. For example, "1/2" and "2/2" under one name give iMax = 2 and
            ' iMaxCnt = 2, so the update goes ahead.
            For i = 0 To DataGridView2.RowCount - 1
                If CStr(DataGridView2.Rows(i).Cells(2).Value) <> "" Then
                    If CStr(DataGridView2.Rows(i).Cells(2).Value) <> "1/1" Then
                        If iMax = 0 Then
                            iMax = CInt(CStr(DataGridView2.Rows(i).Cells(2).Value).Remove(0, CStr(DataGridView2.Rows(i).Cells(2).Value).LastIndexOf("/") + 1))
                            sName1 = DataGridView2.Rows(i).Cells(0).Value
                        End If
                        If CStr(DataGridView2.Rows(i).Cells(0).Value) = sName1 Then
                            iMaxCnt += 1
                        Else
                            Exit Sub
                        End If
                    End If
                End If
            Next
            ' Too few disks and too many disks are reported separately, and neither case writes to
            ' the file.
            If iMax > iMaxCnt Then
                MsgBox("メディア枚数が不足しています。SDFファイルを更新できません。", MsgBoxStyle.Exclamation, "SDFファイルの更新")
                Exit Sub
            ElseIf iMax < iMaxCnt Then
                MsgBox("メディア枚数が正しくありません。SDFファイルを更新できません。", MsgBoxStyle.Exclamation, "SDFファイルの更新")
                Exit Sub
            End If

            'ファイル削除
            Call SdfFileDelete(sName)

            'データを追加する
            '更新を行う
            bRet = SdfFileAdd(sName)
            If bRet Then
                ' Sends ESC to the active document to cancel any running command.
                Response.Write("SDFファイル " & sName & " を更新しました。")

                ' 実行中のコマンドを取り消す (ESC)
                Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.SendStringToExecute(Chr(27), True, False, False)

                '/////////////////////  ファイルに接続   ////////////////////////
                Dim fb As New ArrayList
                fb = GetConnectSDF()

                ' A file that is already connected to the map only gets a confirmation message.
                If fb.Contains(sName) Then
                    MsgBox("SDFファイルを更新しました。" & vbCrLf & _
                           sName, MsgBoxStyle.OkOnly, "SDFファイルの更新")
                    Exit Sub
                End If

                dRet = MsgBox("SDFファイルを更新しました。" & vbCrLf & sName & vbCrLf & vbCrLf & "SDFファイルに接続しますか？", _
                              MsgBoxStyle.YesNo + MsgBoxStyle.Question, "SDFファイル接続")
                If dRet = Windows.Forms.DialogResult.Yes Then
                    ' Connects the file on request and regenerates the active viewport so the new
                    ' layers appear.
                    bRet = SdfFileConnect(sName)
                    If bRet Then
                        ' ドキュメントの取得
                        Dim doc As Autodesk.AutoCAD.Interop.AcadDocument = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
                        doc.Regen(Autodesk.AutoCAD.Interop.Common.AcRegenType.acActiveViewport)
                    End If
                End If
                fb.Clear()
                fb = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        Try
            ' The grid is saved under the old row before iCurrentRow moves, so its entries return
            ' to IMPList.
            Call SaveImpData(iCurrentRow)

            iCurrentRow = e.RowIndex

            Call ClearCell(DataGridView2)

            ' A blank row leaves the grid empty, but iCurrentRow has already moved, so the next
            ' save finds nothing to store.
            If Trim(DataGridView1.Rows(e.RowIndex).Cells(0).Value) = "" Then
                Exit Sub
            End If

            Call ShowImpData(e.RowIndex)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Delete removes the current row if its path is not blank, keeps at least 5 rows and renumbers
    ''' the headers. The removed entry is not in IMPList, so it is dropped from the list; the SDF
    ''' file is unchanged until Update is run.
    ''' </summary>
    Private Sub DataGridView2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView2.KeyUp
        Dim i As Integer
        If e.KeyCode = Keys.Delete Then
            If Trim(DataGridView2.Rows(DataGridView2.CurrentRow.Index).Cells(3).Value) = "" Then
                Exit Sub
            End If
            DataGridView2.Rows.RemoveAt(DataGridView2.CurrentCell.RowIndex)
            If DataGridView2.RowCount < 5 Then
                DataGridView2.RowCount = 5
            End If
            For i = 0 To (DataGridView2.RowCount - 1)
                DataGridView2.Rows(i).HeaderCell.Value = (i + 1).ToString()
            Next
        End If
    End Sub

    Private Sub Btn_BMP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_BMP.Click
        Dim wiz As WizardForm
        Dim FolderPath As String


        ' A blank row 0 means no SDF file is listed.
        If DataGridView1.Rows(0).Cells(0).Value = "" Then
            MsgBox("SDFファイル名が未入力です。", MsgBoxStyle.Exclamation, "ファイルエラー")
            Exit Sub
        End If

        FolderPath = Getfolderpath()

        If FolderPath = "" Then
            MsgBox("電子納品フォルダ名が未入力です。", MsgBoxStyle.Exclamation, "ファイルエラー")
            Exit Sub
        End If

        ' The shared fields are set before the instance is created, and the wizard then opens
        ' modeless.
        WizardForm.FolderPath = FolderPath
        WizardForm.Dialog1Form = Me
        wiz = New WizardForm
        Call Set_BaseMap.ShowModelessDialog(wiz)
    End Sub

    ''' <summary>
    ''' Returns the path in column 3 of the first selected cell's row, or of row 0 when nothing is
    ''' selected; any exception gives "".
    ''' </summary>
    Private Function Getfolderpath() As String
        Dim str As String
        str = ""
        Dim i As Integer
        i = -1

        Try
            If DataGridView2.SelectedCells.Count > 0 Then
                i = DataGridView2.SelectedCells(0).RowIndex
            Else
                i = 0
            End If
            str = DataGridView2.Item(3, i).Value

        Catch ex As Exception
            str = ""
        End Try
        Return str
    End Function

    Private Sub Dialog1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' 実行中のコマンドを取り消す (ESC)
        Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.SendStringToExecute(Chr(27), True, False, False)
        ' After cancelling any running command, brings the main window, found by its title, back
        ' to the front.
        AppActivate(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Text)
    End Sub

    ''' <summary>
    ''' Blanks every cell but keeps the row count, and other methods treat "" as an empty row.
    ''' </summary>
    Private Sub ClearCell(ByVal DataGridView As System.Windows.Forms.DataGridView)
        Dim i As Integer, j As Integer

        For i = 0 To (DataGridView.RowCount - 1)
            For j = 0 To (DataGridView.ColumnCount - 1)
                DataGridView.Rows(i).Cells(j).Value = ""
            Next
        Next
    End Sub

    ''' <summary>
    ''' Lists the SDF files behind the current map's layers, taken from each layer's feature source
    ''' content. The result is sorted and holds no duplicates; an exception returns an empty list.
    ''' </summary>
    Public Shared Function GetConnectSDF() As ArrayList

        Dim mapLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument

        ' The document stays locked while the map and resource service are read, and the lock is
        ' disposed in Finally on every path.
        mapLock = doc.LockDocument
        Dim fileList As New ArrayList()
        Try

            Dim map As AcMapMap = AcMapMap.GetCurrentMap()
            ' Make sure there are layers present.
            Dim layers As MgLayerCollection = map.GetLayers()
            ' A map with no layers returns the empty list.
            If (layers.Count < 1) Then
                Return fileList
            End If

            ' Walk the collection
            For Each layer As MgLayerBase In layers

                Dim resId As MgResourceIdentifier
                ' Each layer's feature source id is read as a resource and turned into text for
                ' the search below.
                Dim resourceId As String = layer.GetFeatureSourceId
                resId = New MgResourceIdentifier(resourceId)
                Dim service As MgResourceService = CType( _
                                  AcMapServiceFactory.GetService(MgServiceType.ResourceService), _
                                  MgResourceService)

                Dim readerContent As MgByteReader
                readerContent = service.GetResourceContent(resId)

                Dim content As String = readerContent.ToString()

                ' Takes the text between the "<Value>" after "<Name>File</Name>" and the next
                ' "</Value>"; 7 is the length of "<Value>". For example,
                ' "<Name>File</Name><Value>C:\db\FDO_1.sdf</Value>" gives "C:\db\FDO_1.sdf". A
                ' layer whose source has no such parameter is passed over.
                If content.IndexOf("<Name>File</Name>") < 0 Then Continue For
                content = content.Remove(0, content.IndexOf("<Name>File</Name>"))
                content = content.Remove(0, content.IndexOf("<Value>") + 7)
                content = content.Remove(content.IndexOf("</Value>"))
                ' Several layers can share one feature source, so each path is added only once.
                If (Not fileList.Contains(content)) Then
                    fileList.Add(content)
                End If

             Next

            ' Sorting keeps the order of DataGridView1 rows, and so the SdfId values, stable
            ' between loads.
            fileList.Sort()
            Return fileList

        Catch ex As Exception
            Response.Write("PROMPT: Failed to get SDF file:")
            fileList = New ArrayList
            Return fileList
        Finally
            mapLock.Dispose()
        End Try

    End Function

    'サイズ変更処理追加（2009/02/25 サイズ変更処理追加）
    Private Sub Dialog1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Column 3 takes the width left over after the header and the first three columns, less a
        ' 6-pixel margin.
        DataGridView2.Columns(3).Width = DataGridView2.Width - (DataGridView2.RowHeadersWidth + DataGridView2.Columns(0).Width + DataGridView2.Columns(1).Width + DataGridView2.Columns(2).Width) - 6
    End Sub
End Class
