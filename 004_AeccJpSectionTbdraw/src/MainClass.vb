' Draws a quantity table at the lower-right corner of each sample line's section view for one
' Civil 3D alignment, with values taken from an XML report. The AECCJPSECTIONTBDRAW command gets
' the file and table type from MainWin. getAlignmentSta then returns (station, section view,
' corner) triples in station order, plus the ground and design profiles. Per-type options are read
' from and saved to a per-user settings file around the option dialog. For each triple the command
' builds a value list: station name, elevations and their difference. processxml appends material
' areas or volumes, and one drawing routine lays out grid and text; all three share that list's
' index layout.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Imports Autodesk.Land
Imports Autodesk.Land.Graphics
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil
Imports AeccLandApplicationServices = Autodesk.Civil.ApplicationServices
Imports AeccManagedUiLand = Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Interop
Imports AeccDbMgd = Autodesk.Civil.DatabaseServices
Imports acdbmgd = Autodesk.AutoCAD.DatabaseServices
Imports acbrmgd = Autodesk.AutoCAD.BoundaryRepresentation
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports AeccInterOpRuntime

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Math
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common


Partial Public Class MainClass
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Appends one string per name in returnlist to vallist and fills them from the XML report. It
    ''' scans for the crosssect element whose sta attribute matches sta. For each materialcrosssect
    ''' inside whose name equals a returnlist entry, it writes that material's area or volume at the
    ''' entry's position. Types 1 and 2 take areas only; type 3 takes volumes at positions 1 and 3
    ''' and areas elsewhere. formatarr(4) to (7) give the decimal places. Entries with no match, a
    ''' missing value or a zero value stay empty.
    ''' </summary>
    Sub processxml(ByVal type As Integer, ByVal sta As Object, ByVal filename As String, ByVal returnlist As ArrayList, ByRef vallist As ArrayList, ByVal formatarr As ArrayList)
        Dim xmlreader As New System.Xml.XmlTextReader(filename)
        Dim idx, valindex As Integer
        ' New entries start after whatever the caller already put in vallist; the command always
        ' passes four (station name, two elevations, difference), so material 0 lands at
        ' vallist(4).
        valindex = vallist.Count
        ' Pre-filling with empty strings fixes the positions, so the drawing routines can index
        ' them and skip blanks even when the file has no data for this station.
        For idx = 0 To returnlist.Count - 1
            vallist.Add("")
        Next
        Do While xmlreader.Read()
            xmlreader.MoveToElement()
            ' Only the opening tag of a non-empty crosssect is considered; the reader goes on
            ' through the whole file, so a second crosssect with the same station is processed too
            ' and its non-zero values replace earlier ones.
            If (xmlreader.Name.ToLower() = "crosssect") AndAlso (Not xmlreader.IsEmptyElement) AndAlso (xmlreader.IsStartElement()) Then
                ' Stations are compared as text rounded to three decimals, so 120.0004 in the file
                ' matches a drawing station of 120.0 (both give "120.000"), while 120.0006 does
                ' not ("120.001").
                If (CType(xmlreader.GetAttribute("sta"), Double).ToString("F3") = CType(sta, Double).ToString("F3")) Then
                    ' Reads forward inside the matched section until its closing crosssect tag.
                    Do While (xmlreader.Read())
                        xmlreader.MoveToElement()
                        If (xmlreader.Name.ToLower() = "materialcrosssect") Then
                            For idx = 0 To returnlist.Count - 1
                                ' Ordinal, case-sensitive name match; a material listed twice in
                                ' returnlist fills both positions.
                                If (CType(returnlist(idx), String).Equals(xmlreader.GetAttribute("name"))) Then
                                    Dim area As Double = 0
                                    ' area is a Double, so the attribute text is converted
                                    ' implicitly; a missing attribute (Nothing) compares equal to
                                    ' "" in Visual Basic and is skipped.
                                    If ((type = 1 Or type = 2) AndAlso xmlreader.GetAttribute("area") <> "") Then
                                        area = xmlreader.GetAttribute("area")
                                        If (area <> 0) Then
                                            Dim areastr As String = "F3"
                                            Dim format As Integer = 3
                                            ' The first half of the positions are cut areas and
                                            ' the second half fill areas. Type 1 has three of each
                                            ' (0-2 use formatarr(4), 3-5 use formatarr(5)); type 2
                                            ' has four of each (0-3 and 4-7). Any position beyond
                                            ' those keeps F3. Example: type 2, idx 5, formatarr(5)
                                            ' = 1 and area 12.345 give "12.3".
                                            If ((type = 1 And idx >= 0 And idx <= 2) Or (type = 2 And idx >= 0 And idx <= 3)) Then
                                                format = formatarr(4)
                                                areastr = "F" + format.ToString()
                                            ElseIf ((type = 1 And idx >= 3 And idx <= 5) Or (type = 2 And idx >= 4 And idx <= 7)) Then
                                                format = formatarr(5)
                                                areastr = "F" + format.ToString()
                                            End If
                                            vallist(valindex + idx) = area.ToString(areastr)
                                        End If
                                    End If
                                    ' For type 3 the four positions are cut area, cut volume, fill
                                    ' area and fill volume, matching drawmlittb's cells; positions
                                    ' 1 and 3 read the volume attribute with formatarr(6) and
                                    ' formatarr(7).
                                    If (type = 3 And (idx = 1 Or idx = 3)) Then
                                        If (xmlreader.GetAttribute("volume") <> "") Then
                                            area = xmlreader.GetAttribute("volume")
                                            If (area <> 0) Then
                                                Dim areastr As String = "F3"
                                                Dim format As Integer = 3
                                                If (idx = 1) Then
                                                    format = formatarr(6)
                                                    areastr = "F" + format.ToString()
                                                Else
                                                    format = formatarr(7)
                                                    areastr = "F" + format.ToString()
                                                End If
                                                vallist(valindex + idx) = area.ToString(areastr)
                                            End If
                                        End If
                                    ElseIf ((type = 3) AndAlso (xmlreader.GetAttribute("area") <> "")) Then
                                        ' Remaining type 3 positions read area: position 0 with
                                        ' formatarr(4), any other with formatarr(5).
                                        area = xmlreader.GetAttribute("area")
                                        If (area <> 0) Then
                                            Dim areastr As String = "F3"
                                            Dim format As Integer = 3
                                            If (idx = 0) Then
                                                format = formatarr(4)
                                                areastr = "F" + format.ToString()
                                            Else
                                                format = formatarr(5)
                                                areastr = "F" + format.ToString()
                                            End If
                                            vallist(valindex + idx) = area.ToString(areastr)
                                        End If
                                    End If
                                End If
                            Next
                        ElseIf (xmlreader.Name.ToLower() = "crosssect") AndAlso (Not xmlreader.IsStartElement()) Then
                            ' Stops at the matched section's end tag; control returns to the outer
                            ' loop, which keeps scanning the rest of the file.
                            Exit Do
                        End If
                    Loop
                End If
            End If
        Loop
        xmlreader.Close()
    End Sub
    Public Sub savsetting(ByVal stype As Integer, ByVal vallist As ArrayList)
        Dim filepath As String
        ' The file sits directly in the user's application-data folder; a separator is added only
        ' when the folder path lacks one.
        filepath = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        If (filepath.Substring(filepath.Length - 1) <> "\") Then
            filepath = filepath + "\"
        End If
        filepath = filepath + "aecctbinfo.inf"
        Dim strarr As New ArrayList
        ' Reading stops at the first empty line as well as at end of file, so a blank line in the
        ' middle shortens the count and causes the zero reset below.
        If (System.IO.File.Exists(filepath)) Then
            Dim streader As System.IO.StreamReader = System.IO.File.OpenText(filepath)
            Dim readstr As String = streader.ReadLine()
            Do While (Not readstr Is Nothing And readstr <> "")
                strarr.Add(readstr)
                readstr = streader.ReadLine()
            Loop
            streader.Close()
        End If

        '---------------------------------------------------
        '在指定路径下创建一个文件。如果该文件已存在，则会覆盖
        Dim sw As System.IO.StreamWriter = System.IO.File.CreateText(filepath)
        ' vallist must hold at least six strings for type 1, eight for type 2 and four for type 3;
        ' a stype outside 1-3 leaves the newly created file empty.
        If (stype = 1) Then
            sw.WriteLine("[TYPE1]")
            sw.WriteLine("c1=" + vallist(0))
            sw.WriteLine("c2=" + vallist(1))
            sw.WriteLine("c3=" + vallist(2))
            sw.WriteLine("d1=" + vallist(3))
            sw.WriteLine("d2=" + vallist(4))
            sw.WriteLine("d3=" + vallist(5))
            ' 21 is the line count of a complete file, and only then are strarr(8)-(15) and
            ' strarr(17)-(20) the TYPE2 and TYPE3 value lines.
            If (strarr.Count <> 21) Then
                sw.WriteLine("[TYPE2]")
                sw.WriteLine("c1=0")
                sw.WriteLine("c2=0")
                sw.WriteLine("c3=0")
                sw.WriteLine("c4=0")
                sw.WriteLine("d1=0")
                sw.WriteLine("d2=0")
                sw.WriteLine("d3=0")
                sw.WriteLine("d4=0")

                sw.WriteLine("[TYPE3]")
                sw.WriteLine("c1=0")
                sw.WriteLine("c2=0")
                sw.WriteLine("c3=0")
                sw.WriteLine("c4=0")
            Else
                sw.WriteLine("[TYPE2]")
                sw.WriteLine(strarr(8))
                sw.WriteLine(strarr(9))
                sw.WriteLine(strarr(10))
                sw.WriteLine(strarr(11))
                sw.WriteLine(strarr(12))
                sw.WriteLine(strarr(13))
                sw.WriteLine(strarr(14))
                sw.WriteLine(strarr(15))

                sw.WriteLine("[TYPE3]")
                sw.WriteLine(strarr(17))
                sw.WriteLine(strarr(18))
                sw.WriteLine(strarr(19))
                sw.WriteLine(strarr(20))
            End If
        End If

        If (stype = 2) Then
            If (strarr.Count <> 21) Then
                sw.WriteLine("[TYPE1]")
                sw.WriteLine("c1=0")
                sw.WriteLine("c2=0")
                sw.WriteLine("c3=0")
                sw.WriteLine("d1=0")
                sw.WriteLine("d2=0")
                sw.WriteLine("d3=0")
            Else
                sw.WriteLine("[TYPE1]")
                sw.WriteLine(strarr(1))
                sw.WriteLine(strarr(2))
                sw.WriteLine(strarr(3))
                sw.WriteLine(strarr(4))
                sw.WriteLine(strarr(5))
                sw.WriteLine(strarr(6))
            End If

            sw.WriteLine("[TYPE2]")
            sw.WriteLine("c1=" + vallist(0))
            sw.WriteLine("c2=" + vallist(1))
            sw.WriteLine("c3=" + vallist(2))
            sw.WriteLine("c4=" + vallist(3))
            sw.WriteLine("d1=" + vallist(4))
            sw.WriteLine("d2=" + vallist(5))
            sw.WriteLine("d3=" + vallist(6))
            sw.WriteLine("d4=" + vallist(7))
            If (strarr.Count <> 21) Then
                sw.WriteLine("[TYPE3]")
                sw.WriteLine("c1=0")
                sw.WriteLine("c2=0")
                sw.WriteLine("c3=0")
                sw.WriteLine("c4=0")
            Else
                sw.WriteLine("[TYPE3]")
                sw.WriteLine(strarr(17))
                sw.WriteLine(strarr(18))
                sw.WriteLine(strarr(19))
                sw.WriteLine(strarr(20))
            End If
        End If

        If (stype = 3) Then
            If (strarr.Count <> 21) Then
                sw.WriteLine("[TYPE1]")
                sw.WriteLine("c1=0")
                sw.WriteLine("c2=0")
                sw.WriteLine("c3=0")
                sw.WriteLine("d1=0")
                sw.WriteLine("d2=0")
                sw.WriteLine("d3=0")

                sw.WriteLine("[TYPE2]")
                sw.WriteLine("c1=0")
                sw.WriteLine("c2=0")
                sw.WriteLine("c3=0")
                sw.WriteLine("c4=0")
                sw.WriteLine("d1=0")
                sw.WriteLine("d2=0")
                sw.WriteLine("d3=0")
                sw.WriteLine("d4=0")
            Else
                sw.WriteLine("[TYPE1]")
                sw.WriteLine(strarr(1))
                sw.WriteLine(strarr(2))
                sw.WriteLine(strarr(3))
                sw.WriteLine(strarr(4))
                sw.WriteLine(strarr(5))
                sw.WriteLine(strarr(6))

                sw.WriteLine("[TYPE2]")
                sw.WriteLine(strarr(8))
                sw.WriteLine(strarr(9))
                sw.WriteLine(strarr(10))
                sw.WriteLine(strarr(11))
                sw.WriteLine(strarr(12))
                sw.WriteLine(strarr(13))
                sw.WriteLine(strarr(14))
                sw.WriteLine(strarr(15))
            End If

            sw.WriteLine("[TYPE3]")
            sw.WriteLine("c1=" + vallist(0))
            sw.WriteLine("c2=" + vallist(1))
            sw.WriteLine("c3=" + vallist(2))
            sw.WriteLine("c4=" + vallist(3))
        End If
        sw.Close()
    End Sub
    ''' <summary>
    ''' Appends the values of section [TYPEn] of the settings file to vallist in file order, without
    ''' clearing the list first. Nothing is added when the file or the section is missing, so
    ''' callers then get back the list as they passed it.
    ''' </summary>
    Sub readsetting(ByVal stype As Integer, ByRef vallist As ArrayList)
        Dim filepath As String
        filepath = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        If (filepath.Substring(filepath.Length - 1) <> "\") Then
            filepath = filepath + "\"
        End If
        filepath = filepath + "aecctbinfo.inf"

        Dim fileheader As String
        ' Example: stype 2 gives "[TYPE2]", the exact header line savsetting writes.
        fileheader = "[TYPE" + CStr(stype) + "]"

        If (System.IO.File.Exists(filepath)) Then
            Dim streader As System.IO.StreamReader = System.IO.File.OpenText(filepath)
            Dim readstr As String = ""
            Dim readflg As Boolean = False
            readstr = streader.ReadLine()

            Dim index As Integer
            ' The loop also ends at an empty line or end of file, like savsetting's reader.
            Do While (Not readstr Is Nothing And readstr <> "")
                If (readstr.Equals(fileheader)) Then
                    readflg = True
                ElseIf (readflg = True And readstr.IndexOf("=") >= 0) Then
                    index = readstr.IndexOf("=")
                    vallist.Add(readstr.Substring(index + 1))
                ElseIf (readflg = True) Then
                    readflg = False
                    Exit Do
                End If
                readstr = streader.ReadLine()
            Loop
            streader.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns the name attribute of the first element named alignment, in any letter case, or ""
    ''' when there is none; the command uses it to pick the drawing's alignment.
    ''' </summary>
    Function getAlignmentName(ByVal filename As String) As String
        Dim xmlreader As New System.Xml.XmlTextReader(filename)
        Do While xmlreader.Read()
            xmlreader.MoveToElement()
            If (xmlreader.Name.ToLower = "alignment") Then
                getAlignmentName = xmlreader.GetAttribute("name")
                xmlreader.Close()
                Return getAlignmentName
            End If
        Loop
        getAlignmentName = ""
        xmlreader.Close()
        Return getAlignmentName
    End Function
    ''' <summary>
    ''' Adds val only if no equal string (ordinal, case-sensitive) is already present, keeping
    ''' first-seen order; each call is a linear scan.
    ''' </summary>
    Sub addtolist(ByRef docomlist As ArrayList, ByVal val As String)
        Dim idx As Integer
        Dim existflg As Boolean = False
        For idx = 0 To docomlist.Count - 1
            If (CType(docomlist(idx), String).Equals(val)) Then
                existflg = True
                Exit For
            End If
        Next
        If (existflg = False) Then
            docomlist.Add(val)
        End If
    End Sub
    ''' <summary>
    ''' Collects material names from the XML material list: cut materials go into comlist1 and fill
    ''' materials into comlist, each without duplicates. quantityType is lower-cased before
    ''' comparing, so "Cut" and "CUT" also match; other types are ignored. Reading stops at the
    ''' closing materiallist tag, so materials later in the file are never seen.
    ''' </summary>
    Sub getcomlist(ByVal filename As String, ByRef comlist As ArrayList, ByRef comlist1 As ArrayList)
        Dim xmlreader As New System.Xml.XmlTextReader(filename)
        Do While xmlreader.Read()
            xmlreader.MoveToElement()
            If (xmlreader.Name.ToLower() = "material") And (xmlreader.NodeType <> Xml.XmlNodeType.EndElement) Then
                If (xmlreader.GetAttribute("quantityType").ToLower() = "切土") Or (xmlreader.GetAttribute("quantityType").ToLower() = "cut") Then
                    addtolist(comlist1, xmlreader.GetAttribute("name"))
                ElseIf (xmlreader.GetAttribute("quantityType").ToLower() = "盛土") Or (xmlreader.GetAttribute("quantityType").ToLower() = "fill") Then
                    addtolist(comlist, xmlreader.GetAttribute("name"))
                End If
            ElseIf (xmlreader.Name.ToLower() = "materiallist") And (xmlreader.NodeType = Xml.XmlNodeType.EndElement) Then
                xmlreader.Close()
                Return
            End If
        Loop
        xmlreader.Close()
    End Sub
    Sub readXML(ByVal filename As String)
        Dim xmlreader As New System.Xml.XmlTextReader(filename)
        Do While xmlreader.Read()

            xmlreader.MoveToElement()
            If (xmlreader.Name.ToLower() = "alignment") Then
                Dim tstr As String
                tstr = xmlreader.GetAttribute("name")
            End If
        Loop
        xmlreader.Close()
    End Sub
    ''' <summary>
    ''' Scales a size given in thousandths: with the drawing routines' defaultScale of 100, 25
    ''' becomes 2.5 and 3.5 becomes 0.35.
    ''' </summary>
    Function processscale(ByVal val As Double, ByVal dimscale As Double) As Double
        processscale = val * dimscale / 1000
        Return processscale
    End Function
    ''' <summary>
    ''' Plain multiplication by dimscale, without processscale's division by 1000.
    ''' </summary>
    Function processunits(ByVal val As Double, ByVal dimscale As Double) As Double
        processunits = val * dimscale
        Return processunits
    End Function
    ''' <summary>
    ''' With no return type, the three-element Double array comes back as Object, the form the COM
    ''' AddLine and AddMText calls take for a point.
    ''' </summary>
    Private Function Pnt(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Dim p(2) As Double
        p(0) = x : p(1) = y : p(2) = z
        Pnt = p
    End Function
    '----------------------------------------------
    '将桩号转换为桩号名称
    '----------------------------------------------
    Public Function sokudenview(ByVal sta As Double, ByVal stapre As String, ByVal majorval As Double, ByVal minorval As Double, ByVal stajd As String, ByVal ishrdb As Boolean) As String
        Dim crossframestaname As String
        Dim kp As Long = 0
        Dim staformat As Integer = 3
        Dim kplong As Double = 0
        Dim tmpkp As Long = 0
        Dim tsta As String
        Dim tstaname As String
        ' Builds the station label. With ishrdb the raw station is formatted with stajd. Otherwise
        ' it is split into a whole count of majorval and a remainder, written "count+rest" after
        ' stapre, or "count-rest" for negative stations.
        If (ishrdb = True) Then
            crossframestaname = sta.ToString(stajd)
        ElseIf (majorval <> 20) Then
            ' kp counts up until kp*majorval passes |sta|, so kp-1 whole intervals fit; the
            ' 0.00001 tolerance counts a station a hair below a multiple as reaching it. majorval
            ' must be positive, or the loop never ends. Example: sta 250.5 with majorval 100
            ' leaves kp at 3.
            Do While (kp * majorval <= Math.Abs(sta) + 0.00001)
                kplong = System.Math.Abs(Math.Abs(sta) - kp * majorval)
                kp = kp + 1
            Loop

            ' Example continued: kplong = 250.5 - 2*100 = 50.5, giving stapre + "2+50.500" with
            ' stajd "F3".
            If (sta > 0) Then
                kplong = sta - CType(kp - 1, Double) * majorval
                tmpkp = kp - 1
                tsta = tmpkp.ToString() + "+" + kplong.ToString(stajd)
                crossframestaname = stapre + tsta
            ElseIf (sta = 0) Then
                kplong = 0
                tsta = "0+" + kplong.ToString(stajd)
                crossframestaname = stapre + tsta
            Else
                ' Negative stations: sta -30 with majorval 100 gives kp-1 = 0 and kplong 30, so
                ' "0-30.000".
                kplong = Math.Abs(Math.Abs(sta) - CType(kp - 1, Double) * majorval)
                tmpkp = kp - 1
                tsta = tmpkp.ToString() + "-" + kplong.ToString(stajd)
                crossframestaname = stapre + tsta
            End If
        Else
            ' With majorval 20 the count comes from Floor, with no loop and no tolerance. Example:
            ' sta 45 gives kp 2 and kplong 5, so "2+5.000"; sta -45 gives "2-5.000".
            kp = Math.Floor(Math.Abs(sta) / majorval)
            If (sta = 0) Then
                kplong = 0
                tsta = "0+" + kplong.ToString(stajd)
                crossframestaname = stapre + tsta
            ElseIf (sta > 0) Then
                kplong = sta - CType(kp, Double) * majorval
                tsta = kp.ToString() + "+" + kplong.ToString(stajd)
                crossframestaname = stapre + tsta
            Else
                kplong = Math.Abs(sta) - CType(kp, Double) * majorval
                tsta = kp.ToString() + "-" + kplong.ToString(stajd)
                crossframestaname = stapre + tsta
            End If
        End If
        Return crossframestaname

    End Function


    '-------------------------------------------------------------------------------
    '　エントリーコマンド実処理（測点情報の作成）
    '-------------------------------------------------------------------------------
    Public Sub drawmlittb(ByVal origin As Object _
             , ByRef acaddoc As AcadDocument, ByVal dimscale As Double, vallist As ArrayList)
        '文字修飾設定
        ' 作業用変数
        Dim defaultScale As Double = 100
        ' Draws the five-row, four-column table for command type 2. The origin arrives as the
        ' table's lower-right corner. Labels go in columns 0 and 2 and values in columns 1 and 3,
        ' with the station spanning columns 1-2 in row 0. vallist needs at least eight entries:
        ' station, ground height, plan height, cut/fill height, cut area, cut volume, fill area
        ' and fill volume.
        Dim w As Double
        Dim h As Double
        Dim hs As Double
        Dim hsn As Double
        Const TEXT_CATEGORY As Double = 3.5
        Const TEXTMOJI_MAX = 2.5

        ' 作画定数の縮尺比例調整
        w = Me.processscale(10, defaultScale)
        ' Sizes come from the fixed defaultScale, not from the dimscale argument: row height w =
        ' 1, column width h = 2.5, station text 0.35 and other text 0.25 drawing units.
        h = Me.processscale(25, defaultScale)
        hs = Me.processscale(TEXT_CATEGORY, defaultScale)
        hsn = Me.processscale(TEXTMOJI_MAX, defaultScale)

        ' 座標、寸法
        Const Y_LENGTH = 5
        Const X_LENGTH = 4

        ' Moves origin to the table's top-left corner (10 left and 5 up with these sizes). origin
        ' is the corner array held in the command's list, so the shift happens in place; drawing
        ' twice with the same array would shift it twice.
        origin(0) = origin(0) - X_LENGTH * h
        origin(1) = origin(1) + Y_LENGTH * w
        ' pt0 to pt3 are top-left, bottom-left, bottom-right and top-right, the order the closed
        ' border polyline takes.
        Dim pt0 As Double() = New Double() {origin(0), origin(1), origin(2)}
        Dim pt1 As Double() = New Double() {origin(0), origin(1) - Y_LENGTH * w, origin(2)}
        Dim pt2 As Double() = New Double() {origin(0) + X_LENGTH * h, origin(1) - Y_LENGTH * w, origin(2)}
        Dim pt3 As Double() = New Double() {origin(0) + X_LENGTH * h, origin(1), origin(2)}

        '外形

        Dim mdls As AcadModelSpace = acaddoc.ModelSpace
        Dim pts(11) As Double
        pts(0) = pt0(0) : pts(1) = pt0(1) : pts(2) = pt0(2)
        pts(3) = pt1(0) : pts(4) = pt1(1) : pts(5) = pt1(2)
        pts(6) = pt2(0) : pts(7) = pt2(1) : pts(8) = pt2(2)
        pts(9) = pt3(0) : pts(10) = pt3(1) : pts(11) = pt3(2)
        Dim pl As AcadPolyline = mdls.AddPolyline(pts)
        pl.Closed = True

        '横
        Dim iY As Long
        ' Horizontal dividers at every row boundary between the border's top and bottom.
        For iY = 1 To Y_LENGTH - 1
            mdls.AddLine(Pnt(origin(0), origin(1) - iY * w, origin(2)), _
                         Pnt(origin(0) + h * X_LENGTH, origin(1) - iY * w, origin(2)))
        Next
        '縦
        mdls.AddLine(Pnt(origin(0) + h, origin(1), origin(2)), _
                     Pnt(origin(0) + h, origin(1) - Y_LENGTH * w, origin(2)))
        ' The line at 2h starts one row down, so columns 1 and 2 merge in row 0 for the station
        ' value; the lines at h and 3h run the full height.
        mdls.AddLine(Pnt(origin(0) + 2 * h, origin(1) - w, origin(2)), _
                     Pnt(origin(0) + 2 * h, origin(1) - Y_LENGTH * w, origin(2)))
        mdls.AddLine(Pnt(origin(0) + 3 * h, origin(1), origin(2)), _
                     Pnt(origin(0) + 3 * h, origin(1) - Y_LENGTH * w, origin(2)))


        '項目の書き出し
        Dim txtp1 As AcadMText
        txtp1 = mdls.AddMText(Pnt(origin(0) + h / 2, origin(1) - w / 2, origin(2)), 0, "測　　　　 点")
        ' InsertionPoint is set again after AttachmentPoint so the given point becomes the text's
        ' middle centre. That point is the cell centre: half a column into column 0 and half a row
        ' below the row's top.
        txtp1.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp1.Height = hsn
        txtp1.InsertionPoint = (Pnt(origin(0) + h / 2, origin(1) - w / 2, origin(2)))

        '地盤高
        Dim txtp2 As AcadMText
        txtp2 = mdls.AddMText(Pnt(origin(0) + h / 2, origin(1) - w - w / 2, origin(2)), 0, "地　 盤 　高")
        txtp2.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp2.Height = hsn
        txtp2.InsertionPoint = (Pnt(origin(0) + h / 2, origin(1) - w - w / 2, origin(2)))

        '土工施工高
        Dim txtp3 As AcadMText
        txtp3 = mdls.AddMText(Pnt(origin(0) + h / 2, origin(1) - 2 * w - w / 2, origin(2)), 0, "土工施工高")
        txtp3.Height = hsn
        txtp3.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp3.InsertionPoint = (Pnt(origin(0) + h / 2, origin(1) - 2 * w - w / 2, origin(2)))

        '計画高
        Dim txtp4 As AcadMText
        txtp4 = mdls.AddMText(Pnt(origin(0) + 2 * h + h / 2, origin(1) - w - w / 2, origin(2)), 0, "計　 画　 高")
        txtp4.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp4.Height = hsn
        txtp4.InsertionPoint = (Pnt(origin(0) + 2 * h + h / 2, origin(1) - w - w / 2, origin(2)))

        '切盛高
        Dim txtp5 As AcadMText
        txtp5 = mdls.AddMText(Pnt(origin(0) + 2 * h + h / 2, origin(1) - 2 * w - w / 2, origin(2)), 0, "切　 盛　 高")
        txtp5.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp5.Height = hsn
        txtp5.InsertionPoint = (Pnt(origin(0) + 2 * h + h / 2, origin(1) - 2 * w - w / 2, origin(2)))

        '切土面積
        Dim txtp6 As AcadMText
        txtp6 = mdls.AddMText(Pnt(origin(0) + h / 2, origin(1) - 3 * w - w / 2, origin(2)), 0, "切 土 面 積")
        txtp6.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp6.Height = hsn
        txtp6.InsertionPoint = (Pnt(origin(0) + h / 2, origin(1) - 3 * w - w / 2, origin(2)))


        '盛土面積
        Dim txtp7 As AcadMText
        txtp7 = mdls.AddMText(Pnt(origin(0) + 2 * h + h / 2, origin(1) - 3 * w - w / 2, origin(2)), 0, "盛 土 面 積")
        txtp7.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp7.Height = hsn
        txtp7.InsertionPoint = (Pnt(origin(0) + 2 * h + h / 2, origin(1) - 3 * w - w / 2, origin(2)))


        '切土量
        Dim txtp8 As AcadMText
        txtp8 = mdls.AddMText(Pnt(origin(0) + h / 2, origin(1) - 4 * w - w / 2, origin(2)), 0, "切　 土　 量")
        txtp8.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp8.Height = hsn
        txtp8.InsertionPoint = (Pnt(origin(0) + h / 2, origin(1) - 4 * w - w / 2, origin(2)))

        '盛土量
        Dim txtp9 As AcadMText
        txtp9 = mdls.AddMText(Pnt(origin(0) + 2 * h + h / 2, origin(1) - 4 * w - w / 2, origin(2)), 0, "盛　 土　 量")
        txtp9.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp9.Height = hsn
        txtp9.InsertionPoint = (Pnt(origin(0) + 2 * h + h / 2, origin(1) - 4 * w - w / 2, origin(2)))

        '値
        Dim txtp10 As AcadMText
        ' The station name is always drawn, centred at 2h across the merged cell, and is the only
        ' text that uses the larger height hs.
        txtp10 = mdls.AddMText(Pnt(origin(0) + 2 * h, origin(1) - w / 2, origin(2)), 0, vallist(0))
        txtp10.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp10.Height = hs
        txtp10.InsertionPoint = (Pnt(origin(0) + 2 * h, origin(1) - w / 2, origin(2)))

        ' Each value is drawn only when non-empty, since processxml and the command use "" for
        ' missing data. vallist(1) sits beside 地盤高 in row 1, and vallist(2) beside 計画高 in column
        ' 3.
        If CStr(vallist(1)) <> "" Then
            Dim txtp11 As AcadMText
            txtp11 = mdls.AddMText(Pnt(origin(0) + h + h / 2, origin(1) - w - w / 2, origin(2)), 0, vallist(1))
            txtp11.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp11.Height = hsn
            txtp11.InsertionPoint = (Pnt(origin(0) + h + h / 2, origin(1) - w - w / 2, origin(2)))
        End If

        If CStr(vallist(2)) <> "" Then
            Dim txtp12 As AcadMText
            txtp12 = mdls.AddMText(Pnt(origin(0) + 3 * h + h / 2, origin(1) - w - w / 2, origin(2)), 0, vallist(2))
            txtp12.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp12.Height = hsn
            txtp12.InsertionPoint = (Pnt(origin(0) + 3 * h + h / 2, origin(1) - w - w / 2, origin(2)))
        End If


        ' vallist(3), the design-minus-ground difference, goes beside 切盛高.
        If CStr(vallist(3)) <> "" Then
            Dim txtp13 As AcadMText
            txtp13 = mdls.AddMText(Pnt(origin(0) + 3 * h + h / 2, origin(1) - 2 * w - w / 2, origin(2)), 0, vallist(3))
            txtp13.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp13.Height = hsn
            txtp13.InsertionPoint = (Pnt(origin(0) + 3 * h + h / 2, origin(1) - 2 * w - w / 2, origin(2)))
        End If

        ' vallist(4) and vallist(5), processxml's positions 0 and 1, are the cut area and cut
        ' volume in column 1, rows 3 and 4.
        If CStr(vallist(4)) <> "" Then
            Dim txtp14 As AcadMText
            txtp14 = mdls.AddMText(Pnt(origin(0) + h + h / 2, origin(1) - 3 * w - w / 2, origin(2)), 0, vallist(4))
            txtp14.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp14.Height = hsn
            txtp14.InsertionPoint = (Pnt(origin(0) + h + h / 2, origin(1) - 3 * w - w / 2, origin(2)))
        End If

        If CStr(vallist(5)) <> "" Then
            Dim txtp15 As AcadMText
            txtp15 = mdls.AddMText(Pnt(origin(0) + h + h / 2, origin(1) - 4 * w - w / 2, origin(2)), 0, vallist(5))
            txtp15.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp15.Height = hsn
            txtp15.InsertionPoint = (Pnt(origin(0) + h + h / 2, origin(1) - 4 * w - w / 2, origin(2)))
        End If

        ' vallist(6) and vallist(7), positions 2 and 3, are the fill area and fill volume in
        ' column 3.
        If CStr(vallist(6)) <> "" Then
            Dim txtp16 As AcadMText
            txtp16 = mdls.AddMText(Pnt(origin(0) + 3 * h + h / 2, origin(1) - 3 * w - w / 2, origin(2)), 0, vallist(6))
            txtp16.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp16.Height = hsn
            txtp16.InsertionPoint = (Pnt(origin(0) + 3 * h + h / 2, origin(1) - 3 * w - w / 2, origin(2)))
        End If

        If CStr(vallist(7)) <> "" Then
            Dim txtp17 As AcadMText
            txtp17 = mdls.AddMText(Pnt(origin(0) + 3 * h + h / 2, origin(1) - 4 * w - w / 2, origin(2)), 0, vallist(7))
            txtp17.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp17.Height = hsn
            txtp17.InsertionPoint = (Pnt(origin(0) + 3 * h + h / 2, origin(1) - 4 * w - w / 2, origin(2)))
        End If


    End Sub


    '-------------------------------------------------------------------------------
    '　ＪＨタイプ１の数量表（切土面積３、盛土面積３）
    '-------------------------------------------------------------------------------
    Public Sub drawjhtb1(ByVal origin As Object _
             , ByRef acaddoc As AcadDocument, ByVal dimscale As Double, vallist As ArrayList)
        ' Three material rows, so vallist needs 4 + 2*3 = 10 entries; dimscale is not passed on.
        Call drawjhtb(origin, acaddoc, 3, vallist)
    End Sub

    '-------------------------------------------------------------------------------
    '　ＪＨタイプ２の数量表（切土面積４、盛土面積４）
    '-------------------------------------------------------------------------------
    Public Sub drawjhtb2(ByVal origin As Object _
             , ByRef acaddoc As AcadDocument, ByVal dimscale As Double, vallist As ArrayList)
        ' Four material rows, so vallist needs 12 entries.
        Call drawjhtb(origin, acaddoc, 4, vallist)
    End Sub

    ' drawmlittb's grid and first three rows, then one row per material: cut area n in columns
    ' 0-1 and fill area n in columns 2-3. vallist holds the station, ground, plan and cut/fill
    ' height, then count cut areas and count fill areas. The origin is the lower-right corner.
    Private Sub drawjhtb(ByVal origin As Object, ByRef acaddoc As AcadDocument, ByVal count As Integer, ByVal vallist As ArrayList)
        ' Same fixed sizes as drawmlittb: w 1, h 2.5, and text heights 0.35 and 0.25.
        Dim defaultScale As Double = 100
        Const TEXT_CATEGORY As Double = 3.5
        Const TEXTMOJI_MAX = 2.5
        Dim w As Double = Me.processscale(10, defaultScale)
        Dim h As Double = Me.processscale(25, defaultScale)
        Dim hs As Double = Me.processscale(TEXT_CATEGORY, defaultScale)
        Dim hsn As Double = Me.processscale(TEXTMOJI_MAX, defaultScale)
        ' Three fixed rows plus one per material: count 3 gives six rows, a table 6 high and 10
        ' wide.
        Dim Y_LENGTH As Integer = 3 + count
        Const X_LENGTH = 4

        ' Moves the lower-right corner array in place to the top-left, as drawmlittb does.
        origin(0) = origin(0) - X_LENGTH * h
        origin(1) = origin(1) + Y_LENGTH * w

        '外形
        Dim mdls As AcadModelSpace = acaddoc.ModelSpace
        Dim pts() As Double = {origin(0), origin(1), origin(2), _
                               origin(0), origin(1) - Y_LENGTH * w, origin(2), _
                               origin(0) + X_LENGTH * h, origin(1) - Y_LENGTH * w, origin(2), _
                               origin(0) + X_LENGTH * h, origin(1), origin(2)}
        Dim pl As AcadPolyline = mdls.AddPolyline(pts)
        pl.Closed = True

        '横
        Dim iY As Long
        For iY = 1 To Y_LENGTH - 1
            mdls.AddLine(Pnt(origin(0), origin(1) - iY * w, origin(2)), _
                         Pnt(origin(0) + h * X_LENGTH, origin(1) - iY * w, origin(2)))
        Next
        '縦
        mdls.AddLine(Pnt(origin(0) + h, origin(1), origin(2)), _
                     Pnt(origin(0) + h, origin(1) - Y_LENGTH * w, origin(2)))
        mdls.AddLine(Pnt(origin(0) + 2 * h, origin(1) - w, origin(2)), _
                     Pnt(origin(0) + 2 * h, origin(1) - Y_LENGTH * w, origin(2)))
        mdls.AddLine(Pnt(origin(0) + 3 * h, origin(1), origin(2)), _
                     Pnt(origin(0) + 3 * h, origin(1) - Y_LENGTH * w, origin(2)))

        '項目の書き出し
        Call drawtbtext(mdls, origin, h / 2, 0, w, "測　　　　 点", hsn)
        Call drawtbtext(mdls, origin, h / 2, 1, w, "地　 盤 　高", hsn)
        Call drawtbtext(mdls, origin, h / 2, 2, w, "土工施工高", hsn)
        Call drawtbtext(mdls, origin, 2 * h + h / 2, 1, w, "計　 画　 高", hsn)
        Call drawtbtext(mdls, origin, 2 * h + h / 2, 2, w, "切　 盛　 高", hsn)
        Dim idx As Integer
        ' Labels are numbered from 1: count 4 gives 切土面積1-4 in column 0 and 盛土面積1-4 in column 2,
        ' rows 3-6.
        For idx = 0 To count - 1
            Call drawtbtext(mdls, origin, h / 2, 3 + idx, w, "切土面積" + CStr(idx + 1), hsn)
            Call drawtbtext(mdls, origin, 2 * h + h / 2, 3 + idx, w, "盛土面積" + CStr(idx + 1), hsn)
        Next

        '値
        Call drawtbtext(mdls, origin, 2 * h, 0, w, vallist(0), hs)
        If CStr(vallist(1)) <> "" Then Call drawtbtext(mdls, origin, h + h / 2, 1, w, vallist(1), hsn)
        If CStr(vallist(2)) <> "" Then Call drawtbtext(mdls, origin, 3 * h + h / 2, 1, w, vallist(2), hsn)
        If CStr(vallist(3)) <> "" Then Call drawtbtext(mdls, origin, 3 * h + h / 2, 2, w, vallist(3), hsn)
        ' Cut values start at vallist(4), and fill values follow right after the cuts. With count
        ' 4, row 5 (idx 2) shows vallist(6) and vallist(10).
        For idx = 0 To count - 1
            If CStr(vallist(4 + idx)) <> "" Then Call drawtbtext(mdls, origin, h + h / 2, 3 + idx, w, vallist(4 + idx), hsn)
            If CStr(vallist(4 + count + idx)) <> "" Then Call drawtbtext(mdls, origin, 3 * h + h / 2, 3 + idx, w, vallist(4 + count + idx), hsn)
        Next
    End Sub

    ' One text centred at x across from the table's left edge, in row iY.
    Private Sub drawtbtext(ByVal mdls As AcadModelSpace, ByVal origin As Object, ByVal x As Double, ByVal iY As Integer, ByVal w As Double, ByVal text As String, ByVal height As Double)
        Dim txtp As AcadMText
        ' The row centre is half a row below the row's top: iY 2 with w 1 puts the text 2.5 below
        ' the table's top edge.
        txtp = mdls.AddMText(Pnt(origin(0) + x, origin(1) - iY * w - w / 2, origin(2)), 0, text)
        txtp.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp.Height = height
        txtp.InsertionPoint = (Pnt(origin(0) + x, origin(1) - iY * w - w / 2, origin(2)))
    End Sub

    '-------------------------------------------------------------------------------
    '　線形の横断測点（横断抽出ラインと横断図）、縦断（地盤・計画）、測点間隔の取得
    '-------------------------------------------------------------------------------
    Sub getAlignmentSta(ByVal acadapp As AcadApplication, ByRef stapre As String, ByRef cinterval As Double, ByRef interval As Double, ByRef hasStations As Boolean, ByVal dispvalarray As ArrayList, ByRef gelev As AeccProfile, ByRef jelev As AeccProfile, ByVal alignmentName As String, ByRef stajd As String, ByVal dimscale As Double, ByRef ishrdb As Boolean)
        ' Works through the Civil 3D COM API of the running application.
        Dim aeccapp As AeccApplication = acadapp.GetInterfaceObject("AeccXUiLand.AeccApplication.7.0")
        Dim aeccdoc As AeccDocument = aeccapp.ActiveDocument
        Dim alignments As New ArrayList
        Dim align As AeccAlignment = Nothing
        Dim i, j, k As Integer
        ' Site alignments first, then siteless ones; the first of the name is taken.
        For i = 0 To aeccdoc.Sites.Count - 1
            For j = 0 To aeccdoc.Sites.Item(i).Alignments.Count - 1
                alignments.Add(aeccdoc.Sites.Item(i).Alignments.Item(j))
            Next
        Next
        For j = 0 To aeccdoc.AlignmentsSiteless.Count - 1
            alignments.Add(aeccdoc.AlignmentsSiteless.Item(j))
        Next
        For Each a As AeccAlignment In alignments
            If a.Name = alignmentName Then
                align = a
                Exit For
            End If
        Next
        ' An unknown name leaves every ByRef output as the caller set it, so hasStations keeps the
        ' command's False.
        If align Is Nothing Then Exit Sub

        ' The station label increments; the caller's values stay where there is no label set.
        If align.LabelSet.MajorStationLabelSet.Count > 0 Then
            ' Only the first major and the first minor station label sets count; interval becomes
            ' sokudenview's majorval.
            interval = align.LabelSet.MajorStationLabelSet.Item(0).Increment
        End If
        If align.LabelSet.MinorStationLabelSet.Count > 0 Then
            cinterval = align.LabelSet.MinorStationLabelSet.Item(0).Increment
        End If

        ' 地盤高 comes from the existing-ground profile and 計画高 from the design profile.
        For Each prof As AeccProfile In align.Profiles
            ' Only the first profile of each type is taken, because the check needs the output to
            ' still be Nothing; the caller must pass Nothing for them to be filled.
            If prof.Type = AeccProfileType.aeccExistingGround And jelev Is Nothing Then
                jelev = prof
            ElseIf prof.Type = AeccProfileType.aeccFinishedGround And gelev Is Nothing Then
                gelev = prof
            End If
        Next

        ' One group of three per sample line with a section view, in station order: the station,
        ' the section view and the view's lower-right corner, where the table's corner goes.
        For Each slg As AeccSampleLineGroup In align.SampleLineGroups
            For Each sl As AeccSampleLine In slg.SampleLines
                ' Sample lines without a section view are skipped; with several views, only the
                ' first gets a table.
                If sl.SectionViews.Count > 0 Then
                    Dim sv As AeccSectionView = sl.SectionViews.Item(0)
                    Dim minobj As Object = Nothing
                    Dim maxobj As Object = Nothing
                    sv.GetBoundingBox(minobj, maxobj)
                    ' The corner is the bounding box's maximum x with minimum y and z, the view's
                    ' lower-right corner.
                    Dim corner() As Double = {CDbl(maxobj(0)), CDbl(minobj(1)), CDbl(minobj(2))}
                    k = 0
                    ' Insertion sort over groups of three: k jumps past every group whose station
                    ' is not above the new one, so equal stations keep arrival order. Example:
                    ' stations arriving as 40, 0, 20 end up ordered 0, 20, 40.
                    Do While k < dispvalarray.Count AndAlso CDbl(dispvalarray(k)) <= sl.Station
                        k = k + 3
                    Loop
                    dispvalarray.InsertRange(k, New Object() {sl.Station, sv, corner})
                End If
            Next
        Next
        hasStations = (dispvalarray.Count > 0)
    End Sub

    Sub drawtest(ByVal minobj As Object, ByVal maxobj As Object, ByRef acaddoc As AcadDocument)
        Dim pts(11) As Double
        Dim pl As AcadPolyline
        pts(0) = CDbl(minobj(0))
        pts(1) = CDbl(minobj(1))
        pts(2) = CDbl(minobj(2))
        pts(3) = CDbl(minobj(0))
        pts(4) = CDbl(maxobj(1))
        pts(5) = CDbl(minobj(2))
        pts(6) = CDbl(maxobj(0))
        pts(7) = CDbl(maxobj(1))
        pts(8) = CDbl(maxobj(2))
        pts(9) = CDbl(maxobj(0))
        pts(10) = CDbl(minobj(1))
        pts(11) = CDbl(maxobj(2))
        pl = acaddoc.ModelSpace.AddPolyline(pts)
        pl.Closed = True
    End Sub

    ''' <summary>
    ''' Command flow: file and type dialog, alignment lookup, material lists, option dialog with
    ''' saved settings, then one table per station. Cancelling a dialog or finding no stations ends
    ''' the command with nothing drawn.
    ''' </summary>
    <CommandMethod("AECCJPSECTIONTBDRAW")>
    Public Sub AECCJPSECTIONTBDRAW()
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim AcApplication As AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim acaddoc As AcadDocument
        Dim dimscale As Double
        Dim window As New MainWin
        Dim type As Long = 0
        acaddoc = AcApplication.ActiveDocument
        Dim i As Long
        Dim stapre As String = ""
        Dim interval As Double = 100
        Dim cinterval As Double = 20
        Dim hasStations As Boolean = False
        Dim dispvalarray As New ArrayList
        Dim gelev As AeccProfile = Nothing
        Dim jelev As AeccProfile = Nothing
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim stajd As String
        Dim ishrdb As Boolean
        dimscale = db.Dimscale
        If Application.ShowModalDialog(window) <> Windows.Forms.DialogResult.OK Then
            ed.WriteMessage("*ｷｬﾝｾﾙ*")
            Exit Sub
        End If
        ' Station names use three decimals and the count+rest form. getAlignmentSta changes
        ' neither stajd, ishrdb nor stapre, so the prefix stays empty.
        stajd = "F3"
        ishrdb = False
        ' hasStations comes back False when no station data was found, and the command stops before
        ' the option dialog.
        Call getAlignmentSta(AcApplication, stapre, cinterval, interval, hasStations, dispvalarray, gelev, jelev, getAlignmentName(window.filename), stajd, dimscale, ishrdb)
        If hasStations = False Then
            MsgBox("平面線形又は横断抽出ラインの情報が見つかりません", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "横断図数量表作成")
            Exit Sub
        End If
        Dim comlist As New ArrayList
        Dim comlist1 As New ArrayList
        ' comlist receives fill materials and comlist1 cut materials; both are handed to the
        ' option dialog.
        Call getcomlist(window.filename, comlist, comlist1)
        Dim htlist As ArrayList
        Dim setoptlist As ArrayList
        ' window.type 0, 1 and any other value select JH type 1, JH type 2 and the drawmlittb
        ' table. Each uses its own settings section (1, 2, 3) and processxml type (1, 2, 3).
        If window.type = 0 Then
            type = 0
            Dim winsec As New JH1Opt
            Dim valinit As New ArrayList
            ' Saved values for the section preload the dialog; the list stays empty if nothing was
            ' saved.
            Call readsetting(1, valinit)
            winsec.valinitlist = valinit
            winsec.comlist = comlist
            winsec.comlist1 = comlist1
            If Application.ShowModalDialog(winsec) <> Windows.Forms.DialogResult.OK Then
                ed.WriteMessage("*ｷｬﾝｾﾙ*")
                Exit Sub
            End If
            ' Settings are saved only after OK, before any drawing.
            Call savsetting(1, winsec.vallist)
            htlist = winsec.returnlist
        ElseIf window.type = 1 Then
            type = 1
            Dim winsec As New JH2Opt
            Dim valinit As New ArrayList
            Call readsetting(2, valinit)
            winsec.valinitlist = valinit
            winsec.comlist = comlist
            winsec.comlist1 = comlist1
            If Application.ShowModalDialog(winsec) <> Windows.Forms.DialogResult.OK Then
                ed.WriteMessage("*ｷｬﾝｾﾙ*")
                Exit Sub
            End If
            Call savsetting(2, winsec.vallist)
            htlist = winsec.returnlist
        Else
            type = 2
            Dim winsec As New MlitOpt
            Dim valinit As New ArrayList
            Call readsetting(3, valinit)
            winsec.valinitlist = valinit
            winsec.comlist = comlist
            winsec.comlist1 = comlist1
            If Application.ShowModalDialog(winsec) <> Windows.Forms.DialogResult.OK Then
                ed.WriteMessage("*ｷｬﾝｾﾙ*")
                Exit Sub
            End If
            Call savsetting(3, winsec.vallist)
            htlist = winsec.returnlist
        End If
        ' setoptlist supplies decimal places: (0) ground height, (1) plan height, (3) difference,
        ' and (4)-(7) for processxml.
        setoptlist = window.doptlist

        ' Each iteration handles one (station, view, corner) triple; i + 2 is the corner.
        For i = 0 To dispvalarray.Count - 1 Step 3
            Dim valpt As New ArrayList
            Dim dispvalstring As String
            Dim datum As Double = 0
            Dim set1 As Boolean = False
            Dim set2 As Boolean = False
            Dim lev1 As Double = 0
            Dim lev2 As Double = 0
            ' valpt always gets exactly four entries before processxml, which is what the drawing
            ' routines' fixed indices assume.
            dispvalstring = sokudenview(CDbl(dispvalarray(i)), stapre, interval, cinterval, stajd, ishrdb)
            valpt.Add(dispvalstring)
            Dim jnull As Boolean = False
            ' Ground height is taken only inside the profile's station range, ends included;
            ' outside it, or with no profile, the entry is "".
            If Not jelev Is Nothing Then
                If dispvalarray(i) >= jelev.StartingStation And dispvalarray(i) <= jelev.EndingStation Then
                    Dim elev1 As Object
                    elev1 = jelev.ElevationAt(CDbl(dispvalarray(i)))
                    lev1 = CDbl(elev1)
                    set1 = True
                    datum = CDbl(elev1)
                    Dim prec1 As Integer = 3
                    ' Example: setoptlist(0) "2" and elevation 12.3456 give "12.35".
                    prec1 = CInt(setoptlist(0))
                    dispvalstring = datum.ToString("F" + prec1.ToString)
                    valpt.Add(dispvalstring)
                Else
                    jnull = True
                End If
            Else
                jnull = True
            End If
            If jnull = True Then
                valpt.Add("")
            End If
            Dim rnull As Boolean = False
            ' Design height follows the same rules, with digits from setoptlist(1).
            If Not gelev Is Nothing Then
                If dispvalarray(i) >= gelev.StartingStation And dispvalarray(i) <= gelev.EndingStation Then
                    Dim elev2 As Object = gelev.ElevationAt(CDbl(dispvalarray(i)))
                    lev2 = CDbl(elev2)
                    set2 = True
                    datum = CDbl(elev2)
                    Dim prec2 As Integer = 3
                    prec2 = CInt(setoptlist(1))
                    dispvalstring = datum.ToString("F" + prec2.ToString)
                    valpt.Add(dispvalstring)
                Else
                    rnull = True
                End If
            Else
                rnull = True
            End If
            If rnull = True Then
                valpt.Add("")
            End If
            ' The difference is design minus ground and needs both heights: 12.00 over 10.50 gives
            ' "1.50" with two digits; otherwise the entry is "".
            If set1 = True And set2 = True Then
                datum = lev2 - lev1
                Dim prec3 As Integer = 3
                prec3 = CInt(setoptlist(3))
                dispvalstring = datum.ToString("F" + prec3.ToString)
                valpt.Add(dispvalstring)
            Else
                valpt.Add("")
            End If
            ' processxml appends this station's material values, then the table is drawn at the
            ' view's corner.
            If type = 0 Then
                Call processxml(1, dispvalarray(i), window.filename, htlist, valpt, setoptlist)
                Call drawjhtb1(dispvalarray(i + 2), acaddoc, dimscale, valpt)
            ElseIf type = 1 Then
                Call processxml(2, dispvalarray(i), window.filename, htlist, valpt, setoptlist)
                Call drawjhtb2(dispvalarray(i + 2), acaddoc, dimscale, valpt)
            Else
                Call processxml(3, dispvalarray(i), window.filename, htlist, valpt, setoptlist)
                Call drawmlittb(dispvalarray(i + 2), acaddoc, dimscale, valpt)
            End If
        Next

        ed.WriteMessage("完了しました.")
    End Sub

End Class
