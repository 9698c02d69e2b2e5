' Turns boring-survey delivery data into Google Earth KML files and picks a map coordinate system
' inside AutoCAD Map / Civil 3D. Disp_GoogleEarth and GetCoordinateFromXML both read four boundary
' values from INDEX_D.XML through XnlCreate and XmlRead. They turn each value from
' degree-minute-second digits into decimal degrees with ExplodeCoordinateData. Disp_GoogleEarth
' then writes the area as one KML polygon, while GetCoordinateFromXML picks the origin from
' CRD_ORIGIN that lies nearest the area's centre. Publish_GoogleEarth collects boring points from
' map layers, finds each point's folder through GetFilePath and writes placemarks through
' Publish_KML. The remaining members set the projection, Civil 3D units and dialogs, and resolve
' files and folders; the module-level tables are only read.
Imports Microsoft.VisualBasic
Imports System
Imports Autodesk.Gis.Map
Imports Autodesk.Gis.Map.ObjectData
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DN = Microsoft.VisualBasic.Constants
Imports Res = System.Resources.ResourceManager
Imports Gcm = System.Globalization.CultureInfo
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Windows.Forms
Imports Graphics = System.Drawing

Imports AC = Autodesk.AutoCAD.Interop
Imports AcCmColor = Autodesk.AutoCAD.Interop.Common.AcColor
Imports System.IO
Imports Autodesk.AutoCAD.Interop
Imports OSGeo.MapGuide
Imports Autodesk.Gis.Map.Platform
Imports System.Xml
Imports Microsoft.Win32
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand


Public Module Set_BaseMap
    ''' <summary>
    ''' Chooses what GetGboringreg returns: CurVer1 and CurVer2 give the second-to-last and last
    ''' segment of the product registry key, and AppPath gives the folder of the calling assembly.
    ''' </summary>
    Public Enum enumRegMode
        CurVer1 = 0
        CurVer2 = 1

        AppPath = 2
    End Enum

    Public IsCivil3D As Boolean = False


    ''' <summary>
    ''' KML text up to the opening coordinates tag of a single polygon placemark; Disp_GoogleEarth
    ''' writes the ring's points between this and KML_SAMPLE2, which closes the same elements in
    ''' reverse order.
    ''' </summary>
    Private KML_SAMPLE1() As String = { _
                 "<?xml version=""1.0"" encoding=""UTF-8""?><kml xmlns=""http://earth.google.com/kml/2.1"">", _
                "<Document>", _
                "  <name>BORING_MAP</name>", _
                "	<StyleMap id=""msn_ylw-pushpin_copy1"">", _
                "		<Pair>", _
                "			<key>normal</key>", _
                "			<styleUrl>#sn_ylw-pushpin_copy1</styleUrl>", _
                "		</Pair>", _
                "		<Pair>", _
                "			<key>highlight</key>", _
                "			<styleUrl>#sh_ylw-pushpin_copy1</styleUrl>", _
                "		</Pair>", _
                "	</StyleMap>", _
                "	<Style id=""sn_ylw-pushpin_copy1"">", _
                "		<PolyStyle>", _
                "			<color>7fffffff</color>", _
                "		</PolyStyle>", _
                "	</Style>", _
                "	<Style id=""sh_ylw-pushpin_copy1"">", _
                "		<IconStyle>", _
                "			<scale>1.2</scale>", _
                "		</IconStyle>", _
                "		<PolyStyle>", _
                "			<color>7fffffff</color>", _
                "		</PolyStyle>", _
                "	</Style>", _
                "  <Placemark>", _
                "    <name>BORING_MAP</name>", _
                "    <styleUrl>#msn_ylw-pushpin_copy1</styleUrl>", _
                "    <Polygon>", _
                "      <outerBoundaryIs>", _
                "        <LinearRing>", _
                "          <coordinates>"}
    Private KML_SAMPLE2() As String = {"          </coordinates>", _
                "        </LinearRing>", _
                "      </outerBoundaryIs>", _
                "    </Polygon>", _
                "  </Placemark>", _
                "</Document>", _
                "</kml>"}
    ''' <summary>
    ''' Indent written before each polygon coordinate line; it is only whitespace, so the KML
    ''' content does not depend on it.
    ''' </summary>
    Private KML_BLNK As String = "            "

    ' 国土調査の座標系原点
    Private CRD_ORIGIN(,) As String = _
                {{1293000, 330000}, _
                 {1310000, 330000}, _
                 {1321000, 360000}, _
                 {1333000, 330000}, _
                 {1342000, 360000}, _
                 {1360000, 360000}, _
                 {1371000, 360000}, _
                 {1383000, 360000}, _
                 {1395000, 360000}, _
                 {1405000, 400000}, _
                 {1401500, 440000}, _
                 {1421500, 440000}, _
                 {1441500, 440000}, _
                 {1420000, 260000}, _
                 {1273000, 260000}, _
                 {1240000, 260000}, _
                 {1310000, 260000}, _
                 {1360000, 200000}, _
                 {1540000, 260000}}
    ' 国土調査の座標系原点座標系コード & Description
    Private sCRD_ORIGIN() As String = { _
            "JGD2K-**-7P", _
            "Japan Geodetic Datum 2000 (7 Parameter Transform) Plane No.**"}

    ''' <summary>
    ''' Two-digit numbers that replace "**" in sCRD_ORIGIN; the index matches the row of CRD_ORIGIN,
    ''' so row 8 yields "09" and the code "JGD2K-09-7P".
    ''' </summary>
    Private sCRD_NO() As String = { _
                    "01", _
                    "02", _
                    "03", _
                    "04", _
                    "05", _
                    "06", _
                    "07", _
                    "08", _
                    "09", _
                    "10", _
                    "11", _
                    "12", _
                    "13", _
                    "14", _
                    "15", _
                    "16", _
                    "17", _
                    "18", _
                    "19"}
    ''' <summary>
    ''' A boundary value equal to this makes GetCoordinateFromXML return False and Disp_GoogleEarth
    ''' refuse the area.
    ''' </summary>
    Private sErrorCoordinate As String = "9999999"

    ''' <summary>
    ''' Writes the survey area given in spath\INDEX_D.XML as a closed KML polygon into the AutoCAD
    ''' support folder and opens the file. Every exception is caught and dropped without a message,
    ''' so a failure partway leaves no notice beyond any message already shown.
    ''' </summary>
    Public Sub Disp_GoogleEarth(spath As String)
        Try
            Dim oApp As AC.AcadApplication
            Dim oDoc As AC.AcadDocument
            oApp = CType(AcApp.AcadApplication, AC.AcadApplication)
            oDoc = oApp.ActiveDocument

            ' A backslash is inserted here, so spath is expected without a trailing separator.
            Dim sPathXML As String = spath & "\INDEX_D.XML"
            Dim sKMLname As String = "BORING_MAP.kml"

            Dim sXmlProp(3) As String

            ' PNG INDEX_D.XMLのチェック 
            If DoChkFileExist(sPathXML, False, True) = False Then
                ' DoChkFileExist was called with bMsg True, so the missing file has already been
                ' reported.
                Exit Sub
            End If
            ' Boring XML取り込み
            If XnlCreate(sPathXML, sXmlProp) = False Then
                ' XnlCreate returns False only when none of the four boundary values was found; no
                ' message is shown in that case.
                Exit Sub
            End If

            ' 座標取得 Str->Double 
            Dim sCrdArray(3) As Double
            Dim ix As Integer
            ' Indexes follow the sprops order in XnlCreate: 0 north latitude, 1 south latitude, 2
            ' east longitude, 3 west longitude.
            For ix = 0 To sCrdArray.Length - 1
                Dim itmp(2) As Integer
                ' The error marker is rejected here. A value that was absent from the XML stays
                ' Nothing, so ExplodeCoordinateData throws internally, returns False, and the same
                ' message appears.
                If sXmlProp(ix) <> sErrorCoordinate AndAlso ExplodeCoordinateData(sXmlProp(ix), itmp) = True Then
                    ' Degrees, minutes and seconds become decimal degrees: 139, 30, 45 gives 139 +
                    ' 0.5 + 0.0125 = 139.5125. The sign is removed during parsing, so the result
                    ' is never negative.
                    sCrdArray(ix) = itmp(0) + itmp(1) / 60 + itmp(2) / 60 / 60
                Else
                    MsgBox("領域情報が取得できません。", MsgBoxStyle.Exclamation, "ファイルエラー")
                    Exit Sub
                End If
            Next ix

            ' GoogleEarth base ファイル open
            Dim sfilename As String
            ' GetSupportPath returns a folder ending in a backslash, which is why the KML name is
            ' appended directly.
            Dim supportpath As String = GetSupportPath()
            If supportpath = "" Then
                MsgBox("Autodeskサポートフォルダが見つかりません。", MsgBoxStyle.Exclamation, "ファイルエラー")
                Exit Sub
            End If
            sfilename = supportpath & sKMLname
            ' FileMode.Create overwrites any earlier BORING_MAP.kml in that folder.
            Dim SWrite As New StreamWriter(New FileStream(sfilename, FileMode.Create))

            For ix = 0 To KML_SAMPLE1.Length - 1
                SWrite.WriteLine(KML_SAMPLE1(ix))
            Next ix
            ' KML wants longitude,latitude. The five points trace west-north, west-south,
            ' east-south, east-north and back to west-north, repeating the first point so the ring
            ' is closed.
            SWrite.WriteLine(KML_BLNK & sCrdArray(3) & "," & sCrdArray(0))
            SWrite.WriteLine(KML_BLNK & sCrdArray(3) & "," & sCrdArray(1))
            SWrite.WriteLine(KML_BLNK & sCrdArray(2) & "," & sCrdArray(1))
            SWrite.WriteLine(KML_BLNK & sCrdArray(2) & "," & sCrdArray(0))
            SWrite.WriteLine(KML_BLNK & sCrdArray(3) & "," & sCrdArray(0))
            For ix = 0 To KML_SAMPLE2.Length - 1
                SWrite.WriteLine(KML_SAMPLE2(ix))
            Next ix
            ' Closing flushes the writer, which must happen before DoChkFileExist hands the file
            ' to the shell.
            SWrite.Close()
            System.Threading.Thread.Sleep(500) ' Sleep 500 Mili 秒

            Dim Msg As String = "KMLファイル " & sfilename & " を作成しました。"
            AcApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Msg)

            ' With bOpen True the finished KML is opened through Process.Start, which launches the
            ' application associated with .kml files.
            DoChkFileExist(sfilename, True, True)

        Catch ex As Exception
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Reads the same boundary values as Disp_GoogleEarth, takes the centre of the area, and
    ''' returns through sCode and sdescription the code and text of the nearest CRD_ORIGIN entry. It
    ''' returns False with both outputs untouched when the XML is missing or holds the error marker
    ''' or an unparsable value, and returns False with both cleared when an exception occurs.
    ''' </summary>
    Public Function GetCoordinateFromXML(spath As String, ByRef sCode As String, ByRef sdescription As String) As Boolean

        Try
            ' 国土調査原点座標取得
            Dim dbl2COrigin(,) As Double
            ' Length is 38 and Rank is 2, so this sizes 19 rows by 2 columns; the row count comes
            ' out right because each row has exactly two entries.
            ReDim dbl2COrigin((CRD_ORIGIN.Length / CRD_ORIGIN.Rank) - 1, CRD_ORIGIN.Rank - 1)

            Dim ix As Integer
            For ix = 0 To CRD_ORIGIN.Length / CRD_ORIGIN.Rank - 1
                ' Each origin is stored as digits in dddmmss / ddmmss form, and a row {1395000,
                ' 360000} parses to longitude 139 + 50/60 = 139.8333 and latitude 36.
                dbl2COrigin(ix, 0) = CDbl(CRD_ORIGIN(ix, 0).Substring(0, 3)) + CDbl(CRD_ORIGIN(ix, 0).Substring(3, 2)) / 60 + CDbl(CRD_ORIGIN(ix, 0).Substring(5, 2)) / 60 / 60
                dbl2COrigin(ix, 1) = CDbl(CRD_ORIGIN(ix, 1).Substring(0, 2)) + CDbl(CRD_ORIGIN(ix, 1).Substring(2, 2)) / 60 + CDbl(CRD_ORIGIN(ix, 1).Substring(4, 2)) / 60 / 60
            Next ix

            ' 引数のKMLおよぴINDEX/D.XMLのチェック
            Dim sPathXML As String = spath & "\" & "INDEX_D.XML"
            Dim sKMLname As String = "BORING_MAP.kml"
            Dim sXmlProp(3) As String
            ' PNG INDEX_D.XMLのチェック 
            If DoChkFileExist(sPathXML, False, True) = False Then
                Return False
            End If
            ' Boring XML取り込み
            If XnlCreate(sPathXML, sXmlProp) = False Then
                Return False
            End If
            ' INDEX_D.XMLにErrorデータが含まれていればあきらめる。
            For ix = 0 To sXmlProp.Length - 1
                If sXmlProp(ix) = sErrorCoordinate Then
                    Return False
                End If
            Next ix
            ' 座標取得 Str->Double 
            Dim sCrdArray(3) As Double
            For ix = 0 To sCrdArray.Length - 1
                Dim itmp(2) As Integer ' 座標分解用
                If ExplodeCoordinateData(sXmlProp(ix), itmp) = True Then
                    sCrdArray(ix) = itmp(0) + itmp(1) / 60 + itmp(2) / 60 / 60
                Else
                    Return False
                End If
            Next ix
            ' 中心ポイントの計算
            Dim CRosspoint(1) As Double
            ' CRosspoint(0) is the mean of east and west longitude and CRosspoint(1) the mean of
            ' north and south latitude, matching the column order of dbl2COrigin.
            CRosspoint(0) = (sCrdArray(2) + sCrdArray(3)) / 2
            CRosspoint(1) = (sCrdArray(0) + sCrdArray(1)) / 2
            ' どこの原点座標を使用するかの選択
            Dim icode As Integer = -1
            ' Any real distance is below this starting value, so the first origin is always
            ' accepted and icode never stays -1 on finite input.
            Dim dDist As Double = 999999999
            Dim iLp As Integer
            ' The bound 18 is fixed and must match the 19 rows of CRD_ORIGIN and the 19 entries of
            ' sCRD_NO.
            For iLp = 0 To 18
                ' Distance is plain Euclidean in degrees, with longitude and latitude weighted
                ' equally. A centre of (139.5, 35.5) is 0.601 from row 8 at (139.8333, 36) and
                ' 1.118 from row 7 at (138.5, 36), so row 8 wins.
                CalcDist(CRosspoint, dbl2COrigin(iLp, 0), dbl2COrigin(iLp, 1), iLp, dDist, icode)
            Next iLp
            ' Res.
            sCode = sCRD_ORIGIN(0).Replace("**", sCRD_NO(icode))
            sdescription = sCRD_ORIGIN(1).Replace("**", sCRD_NO(icode))
            Return True
        Catch ex As Exception
            ' Any exception, such as a malformed origin string, clears both outputs so callers
            ' never see a partial result.
            sCode = ""
            sdescription = ""
            Return False
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Reverse lookup of GetCoordinateFromXML: it compares sCode against all 19 generated codes and
    ''' returns the matching description, or "" when none matches. sCode is not changed.
    ''' </summary>
    Public Function GetCoordinateDescription(ByRef sCode As String) As String
        Dim bfound As Boolean = False
        Dim sdescription As String = ""
        Try
            ' Res. 
            For ix As Integer = 0 To CRD_ORIGIN.Length / CRD_ORIGIN.Rank - 1
                If sCode = sCRD_ORIGIN(0).Replace("**", sCRD_NO(ix)) Then
                    sdescription = sCRD_ORIGIN(1).Replace("**", sCRD_NO(ix))
                End If
            Next ix

            Return (sdescription)
        Catch ex As Exception
            Return (sdescription)
        Finally
        End Try
    End Function

    ' XMLファイルを読み込む
    Public Function XnlCreate(ByVal CurrentFile As String, ByRef sXmlProp() As String) As Boolean

        '' XMLドキュメント読み込み(直接読込)
        Dim rSettings As XmlReaderSettings = New XmlReaderSettings()
        ' A DOCTYPE in the file is allowed to parse instead of raising an error, and with no
        ' resolver no external DTD or entity is fetched.
        rSettings.ProhibitDtd = False
        rSettings.XmlResolver = Nothing

        ' XmlReader.Create sits outside the Try, so an open failure reaches the caller.
        ' Disp_GoogleEarth and GetCoordinateFromXML both run this inside their own Try.
        Dim reader As XmlReader = XmlReader.Create(CurrentFile, rSettings)
        Dim skeyword As String = "境界座標情報"
        ' The order of these names sets the indexes of sXmlProp that the callers rely on: north,
        ' south, east, west.
        Dim sprops() As String = {"北側境界座標緯度", _
                                  "南側境界座標緯度", _
                                  "東側境界座標経度", _
                                  "西側境界座標経度"}
        Dim sresult As String
        ' XmlRead closes the reader only at the end of the document; Finally closes it otherwise.
        Try
            sresult = XmlRead(reader, skeyword, sprops, sXmlProp)
        Finally
            reader.Close()
        End Try
        ' Both "" (stopped at the keyword) and "XML_READER_CLOSE" (end of document with data)
        ' count as success. Values that were never found stay Nothing in sXmlProp.
        If sresult = "XML_DATA_NOTHING" Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Walks the XML and stores the text of each element named in sProp at the matching index of
    ''' sXmlProp. A repeat of the same name before reading stops overwrites the earlier value. It
    ''' returns "" when it stops early, "XML_READER_CLOSE" at the end of the document when at least
    ''' one value was stored, and "XML_DATA_NOTHING" otherwise.
    ''' </summary>
    Public Function XmlRead(ByVal reader As XmlReader, ByVal sKeyWord As String, ByVal sProp() As String, ByRef sXmlProp() As String) As String
        Dim bFound As Boolean = False
        Dim bFlg As Boolean = False
        While reader.Read
            If reader.IsStartElement Then
                ' Self-closing elements carry no text, so an empty property element leaves its
                ' slot unset.
                If reader.IsEmptyElement Then
                Else
                    Dim i As Integer
                    ' When no name matches, the loop leaves i equal to sProp.Length. That is
                    ' harmless because bFound stays False and i is not used as an index.
                    For i = 0 To sProp.Length - 1
                        Dim spp As String = sProp(i)
                        If spp = reader.Name Then
                            bFound = True
                            Exit For
                        End If
                    Next i
                    If bFound = True Then
                        ' Read moves onto the element's content node, and ReadString returns its
                        ' text and leaves the reader on the end tag.
                        reader.Read()
                        Dim s As String = reader.ReadString

                        sXmlProp(i) = s
                        bFlg = True
                        bFound = False
                    End If
                    ' The keyword element is passed over until a value has been stored. After
                    ' that, the next start element with the keyword name ends reading, so a later
                    ' block cannot overwrite values already taken.
                    If reader.Name = sKeyWord And bFlg Then
                        Return ""
                    End If
                End If
            End If
        End While
        ' The reader is closed only on this end-of-document path; XnlCreate closes it again in its
        ' Finally.
        reader.Close()
        If bFlg Then
            Return ("XML_READER_CLOSE")
        End If
        Return ("XML_DATA_NOTHING")
    End Function

    ''' <summary>
    ''' Distance from P to (P1_0, P1_1). dDist and icode carry the best result so far between calls,
    ''' and only a strictly smaller distance replaces it, so on a tie the lower index is kept.
    ''' </summary>
    Public Sub CalcDist(ByVal P() As Double, ByVal P1_0 As Double, ByVal P1_1 As Double, ByVal iNo As Integer, ByRef dDist As Double, ByRef icode As Integer)
        Dim dval01 As Double = 0.0
        dval01 = Math.Sqrt(Math.Pow(P1_0 - P(0), 2) + Math.Pow(P1_1 - P(1), 2))
        If dval01 < dDist Then
            dDist = dval01
            icode = iNo
        End If
    End Sub
    ''' <summary>
    ''' Returns the drawing settings of the active Civil 3D document through COM, or Nothing when
    ''' the COM object cannot be obtained or any step throws.
    ''' </summary>
    Function GetSettingsDrawing() As AeccSettingsDrawing
        Try
            Dim oApp As AC.AcadApplication = CType(AcApp.AcadApplication, AC.AcadApplication)
            Dim aeccDoc As Autodesk.AECC.Interop.UiLand.AeccDocument
            ' GetInterfaceObject throws when this ProgID is not registered; the Catch turns that
            ' into Nothing.
            Dim aeccApp As Autodesk.AECC.Interop.UiLand.AeccApplication = oApp.GetInterfaceObject("AeccXUiLand.AeccApplication.7.0")
            If aeccApp Is Nothing Then
                Return Nothing
            End If
            aeccDoc = aeccApp.ActiveDocument
            Return aeccDoc.Settings.DrawingSettings

        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Sets the drawing units to meters and the coordinate, elevation and distance precision to
    ''' three decimals. An exception, including one from a Nothing argument, stops at the failing
    ''' setting and is dropped, so the settings after it stay unchanged.
    ''' </summary>
    Sub SetUnitMeters(ByVal SettingsDwg As AeccSettingsDrawing)
        Try
            Dim EASet As Autodesk.AECC.Interop.Land.AeccSettingsAmbient = SettingsDwg.AmbientSettings
            Dim UZSet As Autodesk.AECC.Interop.Land.AeccSettingsUnitZone = SettingsDwg.UnitZoneSettings
            ' 単位のセット
            UZSet.DrawingUnits = AeccDrawingUnitType.aeccDrawingUnitsMeters

            ' 座標の精度
            '-0.000
            EASet.CoordinateSettings.Unit.Value = AeccCoordinateUnitType.aecc0_000

            ' 標高の精度
            '-0.000
            EASet.ElevationSettings.Unit.Value = AeccCoordinateUnitType.aecc0_000

            ' 距離の精度
            '-0.000
            EASet.DistanceSettings.Unit.Value = AeccCoordinateUnitType.aecc0_000

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the coordinate system code of the active Map project, or "" when reading it fails.
    ''' </summary>
    Public Function GetCoordinate() As String
        Dim myDocLock As DocumentLock = Nothing

        GetCoordinate = ""
        ' The lock is taken before the Try, so a lock failure reaches the caller; once taken, it
        ' is always released in Finally.
        myDocLock = AcApp.DocumentManager.MdiActiveDocument.LockDocument()
        Try
            Dim oProj As Autodesk.Gis.Map.Project.ProjectModel = HostMapApplicationServices.Application.ActiveProject
            GetCoordinate = oProj.Projection
        Catch ex As Exception
            Response.Write("SetCoordinate失敗")
        Finally
            myDocLock.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Sets the coordinate system code of the active Map project while holding the document lock. A
    ''' failure is reported through Response.Write rather than thrown.
    ''' </summary>
    Public Sub SetCoordinate(ByVal sWSCode As String)
        Dim myDocLock As DocumentLock = Nothing

        myDocLock = AcApp.DocumentManager.MdiActiveDocument.LockDocument()
        Try
            Dim oProj As Autodesk.Gis.Map.Project.ProjectModel = HostMapApplicationServices.Application.ActiveProject
            oProj.Projection = sWSCode

        Catch ex As Exception
            Response.Write("SetCoordinate失敗")
        Finally
            myDocLock.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Publishes every feature of the map layers whose names contain "ボーリング情報" as a KML placemark
    ''' in a file the user chooses, then opens that file. It returns True only after the file is
    ''' written. The cancel and no-data paths return False, and an exception returns False after a
    ''' message. The document stays locked the whole time.
    ''' </summary>
    Public Function Publish_GoogleEarth() As Boolean
        ' kmlファイル作成
        ' PNG のチェック 
        Dim sPNGicon As String = ""
        Dim sPNG01 As String = ""
        Const sBLName As String = "ボーリング名"
        Const sEName As String = "電子柱状図ファイル名"
        Const sEID As String = "電子納品情報ID"
        Dim sMapKey() As String = _
                            {"経度_度", _
                             "経度_分", _
                             "経度_秒", _
                             "緯度_度", _
                             "緯度_分", _
                             "緯度_秒"}
        ' sMapValue(n) holds the value of sMapKey(n): indexes 0–2 are longitude degree, minute and
        ' second, and 3–5 are latitude.
        Dim sMapValue() As String = New String(sMapKey.Length - 1) {}


        sPNGicon = "Boring_icon.png"
        sPNG01 = "Boring_01.png"

        Dim myDocLock As DocumentLock = Nothing
        myDocLock = AcApp.DocumentManager.MdiActiveDocument.LockDocument()
        Try
            ' ボーリングレイヤを取得する
            Dim oCurrentMap As AcMapMap = AcMapMap.GetCurrentMap
            Dim lyrs As MgLayerCollection = oCurrentMap.GetLayers()
            ' A map with no layers at all is rejected with a message before the save dialog
            ' appears.
            If lyrs.Count <= 0 Then
                MsgBox("パブリッシュするデータがありません。", MsgBoxStyle.Exclamation, "パブリッシュ エラー")
                Exit Function
            End If

            Dim skmlname As String = ""
            ' ファイル設定
            Dim oFileDlg As New SaveFileDialog
            With oFileDlg
                .Title = "Google Earthにパブリッシュ"
                .Filter = "KMLファイル(*.KML)|*.KML"
                .FileName = ""
                ' Only Cancel is tested, so any other dialog result goes on with the chosen file
                ' name.
                Dim iResult As DialogResult = .ShowDialog
                If iResult = DialogResult.Cancel Then
                    Exit Function
                End If
                skmlname = .FileName
            End With

            ' スパスのチェック
            Dim bbaseFileExist As Boolean = False
            ' The two PNG files are looked up in the folder of the calling assembly; an empty
            ' result ends publishing with no message.
            Dim sappath As String = GetGboringreg(enumRegMode.AppPath)
            If sappath = "" Then
                Exit Function
            End If
            sPNGicon = IO.Path.Combine(sappath, sPNGicon)
            sPNG01 = IO.Path.Combine(sappath, sPNG01)
            ' Both images must exist for the icon style to be used; otherwise Publish_KML writes
            ' plain placemarks.
            If IO.File.Exists(sPNGicon) And IO.File.Exists(sPNG01) Then
                bbaseFileExist = True
            End If

            Dim iLp As Integer
            ' レイヤコレクションがボーリングなら下記を実行する

            Dim oFeatureService As OSGeo.MapGuide.MgFeatureService
            oFeatureService = CType( _
                    AcMapServiceFactory.GetService(MgServiceType.FeatureService), _
                    OSGeo.MapGuide.MgFeatureService)

            ' ボーリングレイヤのチェック
            Dim LayerNames As System.Collections.Specialized.StringCollection
            LayerNames = New System.Collections.Specialized.StringCollection
            For iLp = 0 To lyrs.Count - 1
                ' This is a substring match, so any layer name containing the marker qualifies.
                If lyrs.Item(iLp).Name.Contains("ボーリング情報") Then
                    LayerNames.Add(lyrs.Item(iLp).Name)
                End If
            Next iLp

            ' Without a boring layer the function returns False with no message.
            If LayerNames.Count < 1 Then
                Exit Function
            End If

            Dim oLayer As MgLayerBase
            Dim sFCName As String
            Dim oFeatureReader As MgFeatureReader
            Dim filter As String
            Dim oResId As MgResourceIdentifier
            Dim sBoringname As String()
            Dim sBoringlogname() As String
            Dim sparaPath() As String
            Dim dpGeom(,) As Double
            ' Integer position counter
            Dim i As Integer = -1
            Dim iBoringid As Integer


            ' The arrays start with one empty slot, so if no feature is read Publish_KML still
            ' writes one placemark with empty text at 0,0.
            ReDim sparaPath(0)
            ReDim sBoringname(0)
            ReDim sBoringlogname(0)
            ' Row 0 holds longitude and row 1 latitude. The feature index is the last dimension
            ' because ReDim Preserve can only grow the last dimension.
            ReDim dpGeom(1, 0)

            ' For each layer, the text left after removing "ボーリング情報" is passed to GetFilePath: a
            ' layer "ボーリング情報A" gives "A" and a lookup in layer "電子納品情報A".
            For iLp = 0 To LayerNames.Count - 1

                ' Layerの取得
                oLayer = lyrs.GetItem(LayerNames(iLp))
                ' オブジェクトタイプの取得
                sFCName = oLayer.GetFeatureClassName()
                ' An empty filter selects every feature of the class.
                filter = ""
                Dim myQuery As New MgFeatureQueryOptions
                myQuery.SetFilter(filter)

                oResId = New MgResourceIdentifier(oLayer.GetFeatureSourceId())
                oFeatureReader = oFeatureService.SelectFeatures(oResId, sFCName, myQuery)

                Dim propertyNames As New System.Collections.Specialized.StringCollection()
                Dim jLp As Integer

                ' Property names are collected once per layer so that the Contains checks below
                ' skip attributes the class lacks instead of letting GetString throw.
                For jLp = 0 To oFeatureReader.GetPropertyCount - 1
                    propertyNames.Add(oFeatureReader.GetPropertyName(jLp))
                Next jLp
                ' Finally closes the reader when a feature fails to read as well.
                Try
                    While oFeatureReader.ReadNext()
                        For jLp = 0 To sMapKey.Length - 1
                            If (propertyNames.Contains(sMapKey(jLp))) Then
                                sMapValue(jLp) = oFeatureReader.GetString(sMapKey(jLp))
                            End If
                        Next jLp

                        ' All four arrays grow together, so index i describes the same feature in
                        ' each.
                        i = i + 1
                        ReDim Preserve sparaPath(i)
                        ReDim Preserve sBoringname(i)
                        ReDim Preserve sBoringlogname(i)
                        ReDim Preserve dpGeom(1, i)


                        ' Boringidの取得()
                        If propertyNames.Contains(sEID) Then
                            ' The ID read here is the key GetFilePath uses in the matching
                            ' delivery layer.
                            iBoringid = oFeatureReader.GetInt32(sEID)
                        End If

                        If propertyNames.Contains(sBLName) Then
                            sBoringname(i) = oFeatureReader.GetString(sBLName)
                        End If
                        If propertyNames.Contains(sEName) Then
                            sBoringlogname(i) = oFeatureReader.GetString(sEName)
                        End If
                        ' The strings go through CDbl into decimal degrees: 139, 45, 30 gives 139
                        ' + 0.75 + 0.008333 = 139.758333.
                        dpGeom(0, i) = CDbl(sMapValue(0)) + CDbl(sMapValue(1)) / 60 + CDbl(sMapValue(2)) / 60 / 60
                        dpGeom(1, i) = CDbl(sMapValue(3)) + CDbl(sMapValue(4)) / 60 + CDbl(sMapValue(5)) / 60 / 60
                        ' ボーリング名称からPath部分の取得する
                        sparaPath(i) = GetFilePath(LayerNames(iLp).Replace("ボーリング情報", ""), iBoringid)
                    End While
                Finally
                    oFeatureReader.Close()
                End Try
            Next iLp

            ' KMLファイルの出力
            Dim SWrite As New StreamWriter(New FileStream(skmlname, FileMode.Create))
            ' Publish_KML writes through the open writer, and this method closes it afterwards.
            Publish_KML(bbaseFileExist, skmlname, sPNGicon, sPNG01, sparaPath, sBoringname, sBoringlogname, dpGeom, SWrite)
            SWrite.Close()
            System.Threading.Thread.Sleep(500) ' Sleep 500 Mili 秒

            Dim Msg As String = "KMLファイル " & skmlname & " を作成しました。"
            AcApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Msg)
            ' This is the only place the result becomes True, after the file is written and
            ' closed.
            Publish_GoogleEarth = True

            ' With bOpen True the KML is opened in the application associated with .kml files.
            DoChkFileExist(skmlname, True, True)
        Catch ex As Exception
            ' Any exception, such as a CDbl failure on an attribute value, aborts publishing with
            ' the message. The output file may then have been created but left incomplete.
            MsgBox("パブリッシュできませんでした。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "パブリッシュ エラー")
        Finally
            myDocLock.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Writes a KML document of point placemarks, one per entry of sName. wMode picks the header
    ''' with icon styles and a preview image, or the plain header. spath, sBlName and dGeom must
    ''' have at least as many entries as sName. The caller owns and closes TFile, and exceptions are
    ''' dropped, leaving whatever was already written.
    ''' </summary>
    Private Function Publish_KML(ByVal wMode As Boolean, ByVal kpath As String, ByVal BiconPath As String, ByVal BpngPath As String, ByVal spath() As String, ByVal sName() As String, ByVal sBlName() As String, ByVal dGeom(,) As Double, ByRef TFile As StreamWriter) As Boolean

        ' wMode True アイコン付きで出力、 False アイコンなしで出力
        Dim sTitle01() As String = _
                            {"<?xml version=""1.0"" encoding=""UTF-8""?>", _
                        "<kml xmlns=""http://earth.google.com/kml/2.1"">", _
                        "<Document>", _
                        "	<name>FILEPATH</name>", _
                        "	<Style id=""sn_Boring_icon"">", _
                        "		<IconStyle>", _
                        "			<scale>1.1</scale>", _
                        "			<Icon>", _
                        "				<href>BICONPATH</href>", _
                        "			</Icon>", _
                        "		</IconStyle>", _
                        "		<ListStyle>", _
                        "		</ListStyle>", _
                        "	</Style>", _
                        "	<Style id=""sh_Boring_icon"">", _
                        "		<IconStyle>", _
                        "			<scale>1.3</scale>", _
                        "			<Icon>", _
                        "				<href>BICONPATH</href>", _
                        "			</Icon>", _
                        "		</IconStyle>", _
                        "		<ListStyle>", _
                        "		</ListStyle>", _
                        "	</Style>", _
                        "	<StyleMap id=""msn_Boring_icon"">", _
                        "		<Pair>", _
                        "			<key>normal</key>", _
                        "			<styleUrl>#sn_Boring_icon</styleUrl>", _
                        "		</Pair>", _
                        "		<Pair>", _
                        "			<key>highlight</key>", _
                        "			<styleUrl>#sh_Boring_icon</styleUrl>", _
                        "		</Pair>", _
                        "	</StyleMap>", _
                        "	<Folder>", _
                        "		<name>Boring</name>", _
                        "		<open>1</open>"}

        ' Header without styles, used when the icon images are missing.
        Dim sTitle02() As String = _
                                    {"<?xml version=""1.0"" encoding=""UTF-8""?>", _
                                "<kml xmlns=""http://earth.google.com/kml/2.1"">", _
                                "<Document>", _
                                "	<name>FILEPATH</name>", _
                                "	<Folder>", _
                                "		<name>Boring</name>", _
                                "		<open>1</open>"}

        ' Closes the Folder, Document and kml elements that both headers open.
        Dim sEnd As String() = _
                            {"</Folder>", _
                            "</Document>", _
                            "</kml>"}

        Dim ix As Integer
        Try
            If wMode = False Then
                ' タイトル部分の書込み
                For ix = 0 To sTitle02.Length - 1
                    If sTitle02(ix).Contains("FILEPATH") Then
                        ' Only the file name goes into the document name: "C:\Out\Map.KML" becomes
                        ' "Map.KML". A path without a backslash gives LastIndexOf -1, which
                        ' removes nothing.
                        TFile.WriteLine(sTitle02(ix).Replace("FILEPATH", kpath.Remove(0, kpath.LastIndexOf("\") + 1)))
                    Else
                        TFile.WriteLine(sTitle02(ix))
                    End If
                Next ix

                ' The count comes from sName alone, so the other arrays are indexed by the same
                ' position.
                For ix = 0 To sName.Length - 1
                    TFile.WriteLine("		<Placemark>")
                    TFile.WriteLine("		<name>" & sName(ix) & "</name>")
                    TFile.WriteLine("		<description>")
                    TFile.WriteLine("			<![CDATA[Boring Log PDF Preview<br>")
                    ' The link is the delivery path with "BORING\LOG\" and the log file name
                    ' appended directly. No separator is inserted, so the stored path must end in
                    ' a backslash for the link to resolve.
                    TFile.WriteLine("			<a href=""" & spath(ix) & "BORING\LOG\" & sBlName(ix) & """  border=""0"">")
                    TFile.WriteLine("			電子柱状図を開く</a><br>]]>")
                    TFile.WriteLine("		</description>")
                    TFile.WriteLine("			<Point>")
                    ' Longitude comes first, then latitude, as KML requires.
                    TFile.WriteLine("				<coordinates>" & dGeom(0, ix) & "," & dGeom(1, ix) & "</coordinates>")
                    TFile.WriteLine("			</Point>")
                    TFile.WriteLine("		</Placemark>")
                Next ix

            ElseIf wMode = True Then
                ' タイトル部分の書込み
                For ix = 0 To sTitle01.Length - 1
                    If sTitle01(ix).Contains("FILEPATH") Then
                        TFile.WriteLine(sTitle01(ix).Replace("FILEPATH", kpath.Remove(0, kpath.LastIndexOf("\") + 1)))
                    ElseIf sTitle01(ix).Contains("BICONPATH") Then
                        ' BICONPATH occurs in both the normal and highlight styles, and each line
                        ' is replaced separately.
                        TFile.WriteLine(sTitle01(ix).Replace("BICONPATH", BiconPath))
                    Else
                        TFile.WriteLine(sTitle01(ix))
                    End If
                Next ix

                For ix = 0 To sName.Length - 1
                    TFile.WriteLine("		<Placemark>")
                    TFile.WriteLine("		<name>" & sName(ix) & "</name>")
                    TFile.WriteLine("		<description>")
                    TFile.WriteLine("			<![CDATA[Boring Log PDF Preview<br><center>")
                    TFile.WriteLine("			<a href=""" & spath(ix) & "BORING\LOG\" & sBlName(ix) & """  border=""0"">")
                    ' The preview image is the same PNG for every placemark; only the link target
                    ' differs.
                    TFile.WriteLine("			<img src=""" & BpngPath & """width=160 height=220><center></a><br>]]>")
                    TFile.WriteLine("		</description>")
                    ' Every placemark refers to the style map defined in sTitle01, which switches
                    ' between the two icon scales.
                    TFile.WriteLine("		<styleUrl>#msn_Boring_icon</styleUrl>")
                    TFile.WriteLine("			<Point>")
                    TFile.WriteLine("				<coordinates>" & dGeom(0, ix) & "," & dGeom(1, ix) & "</coordinates>")
                    TFile.WriteLine("			</Point>")
                    TFile.WriteLine("		</Placemark>")
                Next ix
            End If
            ' 終了部分の書込み
            For ix = 0 To sEnd.Length - 1
                TFile.WriteLine(sEnd(ix))
            Next ix

        Catch ex As Exception

        End Try


    End Function
    ' path kmlfile用の相対パス名を返す
    Private Function GetFilePath(ByVal sdfName As String, ByVal id As Int32) As String

        ' Looks up the "path" attribute of the feature with the given id in layer "電子納品情報" +
        ' sdfName. It returns "" when the layer cannot be found, no row matches, or any step
        ' throws, because the function value is set to "" before the Try.
        Dim myDocLock As DocumentLock = Nothing
        GetFilePath = ""
        myDocLock = AcApp.DocumentManager.MdiActiveDocument.LockDocument()
        Try
            Dim oCurrentMap As AcMapMap = AcMapMap.GetCurrentMap
            Dim oFeatureService As OSGeo.MapGuide.MgFeatureService
            oFeatureService = CType( _
                    AcMapServiceFactory.GetService(MgServiceType.FeatureService), _
                    OSGeo.MapGuide.MgFeatureService)
            Dim lyrs As MgLayerCollection = oCurrentMap.GetLayers()
            Dim sFCName As String
            Dim oFeatureReader As MgFeatureReader
            Dim oResId As MgResourceIdentifier
            ' The name is built from the suffix that Publish_GoogleEarth stripped from the boring
            ' layer name, so the two layers are paired by that shared suffix.
            Dim oLayer As MgLayerBase = lyrs.GetItem("電子納品情報" & sdfName)

            ' オブジェクトタイプの取得
            sFCName = oLayer.GetFeatureClassName()
            Dim myQuery As New MgFeatureQueryOptions
            ' The id is an Int32, so the filter text is a bare number such as "id = 12".
            myQuery.SetFilter("id = " & id)
            oResId = New MgResourceIdentifier(oLayer.GetFeatureSourceId())
            oFeatureReader = oFeatureService.SelectFeatures(oResId, sFCName, myQuery)

            Dim sPath As String = ""
            ' If several rows match, the last one read wins. Finally closes the reader when a row
            ' fails to read as well.
            Try
                While oFeatureReader.ReadNext()
                    id = oFeatureReader.GetInt32("id")
                    sPath = oFeatureReader.GetString("path")
                End While
            Finally
                oFeatureReader.Close()
            End Try
            Return sPath


        Catch ex As Exception
        Finally
            myDocLock.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Shows the form modally, owned by the AutoCAD main window.
    ''' </summary>
    Public Sub ShowModalDialog(ByVal formToShow As Form)
        AcApp.ShowModalDialog(AcApp.MainWindow.Handle, formToShow)
    End Sub
    ''' <summary>
    ''' Shows the form without blocking, owned by the AutoCAD main window.
    ''' </summary>
    Public Sub ShowModelessDialog(ByVal formToShow As Form)
        AcApp.ShowModelessDialog(AcApp.MainWindow.Handle, formToShow)
    End Sub
    ''' <summary>
    ''' Brings forward the window whose title matches FormName; AppActivate throws when there is
    ''' none, which yields False.
    ''' </summary>
    Public Function SetActiveForm(FormName As String) As Boolean
        Try
            AppActivate(FormName)
            Return True
        Catch ex As Exception
            Return False
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Checks that a file exists and, when bOpen is True, opens it with its associated application.
    ''' sPath may be a single path or a comma-separated list of candidates such as JoinFilePath
    ''' builds. It returns True when a file is found and False otherwise, including after an
    ''' exception, which is shown in a message.
    ''' </summary>
    Public Function DoChkFileExist(ByVal sPath As String, Optional ByVal bOpen As Boolean = True, Optional bMsg As Boolean = True) As Boolean
        Try
            DoChkFileExist = False
            Dim skento() As String
            ' For a list, the first candidate that exists is opened and ends the search: with
            ' "C:\a.pdf,C:\b.pdf" where only b exists, b is opened.
            If sPath.Contains(",") Then
                skento = sPath.Split(","c)
                Dim sNotFound As String = vbCrLf
                For iLoop As Integer = 0 To skento.Length - 1
                    If IO.File.Exists(skento(iLoop)) Then
                        If Not bOpen = False Then
                            System.Diagnostics.Process.Start(skento(iLoop))
                        End If
                        Return True
                    Else
                        sNotFound = sNotFound & skento(iLoop) & vbCrLf
                    End If
                Next iLoop
                ' For a list, the not-found message appears whatever bMsg is, and it names every
                ' candidate.
                MsgBox("ファイルが見つかりません。" & sNotFound, MsgBoxStyle.Exclamation, "ファイルエラー")
                Return False
            Else
                ' A single path may not contain a comma, since any comma sends it down the list
                ' branch.
                If IO.File.Exists(sPath) Then
                    If Not bOpen = False Then
                        System.Diagnostics.Process.Start(sPath)
                    End If
                    Return True
                Else
                    ' bMsg lets callers that only probe for a file avoid the message.
                    If Not bMsg = False Then
                        MsgBox("ファイル（" & sPath & ")が見つかりません。", MsgBoxStyle.Exclamation, "ファイルエラー")
                    End If
                    Return False
                End If
            End If

        Catch ex As Exception
            ' Process.Start can fail even when the file exists, for example when no application is
            ' associated with it; that path shows this message and returns False.
            MsgBox("ファイル（" & sPath & ")を開くことができません。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "ファイルエラー")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Appends filename to each comma-separated folder and rejoins the results with commas:
    ''' "C:\A\,D:\B\" and "x.pdf" give "C:\A\x.pdf,D:\B\x.pdf". No separator is inserted, so each
    ''' folder must end in a backslash.
    ''' </summary>
    Public Function JoinFilePath(ByVal sPath As String, ByVal filename As String) As String
        Dim sReturn As String = ""
        Dim iloop As Integer

        If sPath.Contains(",") Then
            Dim skento() As String = sPath.Split(","c)
            For iloop = 0 To skento.Length - 1
                sReturn = sReturn & skento(iloop) & filename & ","
            Next iloop
            ' Removes the comma added after the last candidate.
            If sReturn.EndsWith(",") Then
                sReturn = sReturn.Remove(sReturn.Length - 1)
            End If
        Else
            sReturn = sPath & filename
        End If
        Return sReturn
    End Function
    ''' <summary>
    ''' Returns a folder ending in a backslash, taken from the first of these preference paths that
    ''' yields one: the parent of the tool palette path, the parent of the custom icon path, or the
    ''' parent of the first support path entry.
    ''' </summary>
    Public Function GetSupportPath() As String
        'SupportPathを取得する
        Dim oApp As AC.AcadApplication
        Dim oDoc As AC.AcadDocument

        oApp = CType(AcApp.AcadApplication, AC.AcadApplication)
        oDoc = oApp.ActiveDocument

        Dim oApPref As AC.AcadPreferences = oDoc.Application.Preferences
        ' Cutting after the last backslash keeps the parent folder: "C:\X\Support\ToolPalette"
        ' gives "C:\X\Support\". A path with no backslash is cut to "".
        Dim sres As String = oApPref.Files.ToolPalettePath.Remove(oApPref.Files.ToolPalettePath.LastIndexOf("\") + 1)
        If sres = "" Then
            sres = oApPref.Files.CustomIconPath.Remove(oApPref.Files.CustomIconPath.LastIndexOf("\") + 1)
        End If
        If sres = "" Then
            ' The support path holds several folders separated by semicolons, and only the first
            ' is used.
            Dim iSep As Integer = oApPref.Files.SupportPath.IndexOf(";")
            If iSep >= 0 Then
                sres = oApPref.Files.SupportPath.Remove(iSep)
            Else
                sres = oApPref.Files.SupportPath
            End If
            ' If this last candidate has no backslash, the result is "", which Disp_GoogleEarth
            ' reports as a missing folder.
            sres = sres.Remove(sres.LastIndexOf("\") + 1)
        End If

        Return sres

    End Function
    ''' <summary>
    ''' Returns a registry-derived product name for the two CurVer modes, or the folder of the
    ''' calling assembly for AppPath. Any exception, such as a missing registry key, yields "".
    ''' </summary>
    Public Function GetGboringreg(ByVal sMode As enumRegMode) As String
        Try
            Select Case sMode
                Case enumRegMode.CurVer1, enumRegMode.CurVer2
                    Dim productKey As String = Autodesk.AutoCAD.Runtime.SystemObjects.DynamicLinker.ProductKey
                    Dim Separator() As Char = {"\"c}
                    ' テキスト行末尾の\テキストを削除する。
                    productKey = productKey.TrimEnd(Separator)
                    ' 文字列を\で分割する。 
                    Dim spl() As String = productKey.Split(Separator)
                    ' With a key like "Software\Autodesk\AutoCAD\A\B", CurVer1 gives "A" and
                    ' CurVer2 gives "B".
                    If UBound(spl) >= 1 Then
                        If sMode = enumRegMode.CurVer1 Then Return spl(UBound(spl) - 1)
                        Return spl(UBound(spl))
                    Else
                        ' With fewer than two segments, the values come from the CurVer entries in
                        ' the current user's registry: first under the AutoCAD key, then under the
                        ' subkey that value names.
                        Dim AutoCADKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Autodesk\AutoCAD")
                        Dim sCurVer As String = AutoCADKey.GetValue("CurVer")
                        If sMode = enumRegMode.CurVer1 Then Return sCurVer
                        AutoCADKey = Registry.CurrentUser.OpenSubKey("Software\Autodesk\AutoCAD\" & sCurVer)
                        Dim sCurVer2 As String = AutoCADKey.GetValue("CurVer")
                        Return sCurVer2
                    End If
                Case Else
                    ' CodeBase is a file URI, so it goes through Uri.LocalPath to become a normal
                    ' path before its folder is taken.
                    Dim assemblyPath As String = System.Reflection.Assembly.GetCallingAssembly().CodeBase
                    Dim uri As New System.Uri(assemblyPath)
                    Return System.IO.Path.GetDirectoryName(uri.LocalPath)
            End Select
        Catch ex As Exception
            Return ""
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Splits a coordinate string into degrees, minutes and seconds in iCode, which is replaced by
    ''' a new three-element array. It returns False for a length other than 6 or 7 after removing a
    ''' sign, for non-digit text, or for Nothing.
    ''' </summary>
    Private Function ExplodeCoordinateData(ByVal sCode As String, ByRef iCode() As Integer) As Boolean
        ' sCode : 0000000 or -0000000
        Try
            ReDim iCode(2)
            iCode(0) = 0 : iCode(1) = 0 : iCode(2) = 0

            ' A leading + or - is discarded, so "-1393045" and "1393045" give the same result.
            If sCode.StartsWith("+") Or sCode.StartsWith("-") Then
                sCode = sCode.Remove(0, 1)
            End If

            ' Seven digits mean a three-digit degree, used for longitude: "1393045" gives 139, 30,
            ' 45. Six digits mean a two-digit degree, used for latitude: "354530" gives 35, 45,
            ' 30.
            If sCode.Length = 7 Then ' ddd mm ss
                iCode(0) = CInt(sCode.Substring(0, 3))
                iCode(1) = CInt(sCode.Substring(3, 2))
                iCode(2) = CInt(sCode.Substring(5, 2))
            ElseIf sCode.Length = 6 Then ' dd mm ss 
                iCode(0) = CInt(sCode.Substring(0, 2))
                iCode(1) = CInt(sCode.Substring(2, 2))
                iCode(2) = CInt(sCode.Substring(4, 2))
            Else
                Return False
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
