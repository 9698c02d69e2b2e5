Partial Public Class MainClass
    Public Sub New()

    End Sub
    Sub processxml(ByVal type As Integer, ByVal sta As Object, ByVal filename As String, ByVal returnlist As ArrayList, ByRef vallist As ArrayList, ByVal formatarr As ArrayList)
        Dim xmlreader As New System.Xml.XmlTextReader(filename)
        Dim idx, valindex As Integer
        ' This call's results occupy vallist(valindex) to vallist(valindex + returnlist.Count -
        ' 1), so repeated calls append one row per station. A material that is not found, or has a
        ' zero value, keeps "".
        valindex = vallist.Count
        For idx = 0 To returnlist.Count - 1
            vallist.Add("")
        Next
        Do While xmlreader.Read()
            xmlreader.MoveToElement()
            ' An empty crosssect has no end tag, so scanning inside it would run on into the next
            ' station's materials.
            If (xmlreader.Name.ToLower() = "crosssect") And (Not xmlreader.IsEmptyElement) And (xmlreader.IsStartElement()) Then
                ' Stations match when both format to the same three decimals, so 120.0004 matches
                ' 120.
                If (CType(xmlreader.GetAttribute("sta"), Double).ToString("F3") = CType(sta, Double).ToString("F3")) Then
                    Do While (xmlreader.Read())
                        xmlreader.MoveToElement()
                        If (xmlreader.Name.ToLower() = "materialcrosssect") Then
                            For idx = 0 To returnlist.Count - 1
                                ' The name match is ordinal and case-sensitive.
                                If (CType(returnlist(idx), String).Equals(xmlreader.GetAttribute("name"))) Then
                                    Dim area As Double = 0
                                    ' In VB, a missing attribute (Nothing) compares equal to "",
                                    ' so it is skipped like an empty one.
                                    If ((type = 1 Or type = 2) AndAlso xmlreader.GetAttribute("area") <> "") Then
                                        area = xmlreader.GetAttribute("area")
                                        If (area <> 0) Then
                                            Dim areastr As String = "F3"
                                            Dim format As Integer = 3
                                            ' Type 1 columns 0-2 and type 2 columns 0-3 use
                                            ' decimals from formatarr(4), and the following three
                                            ' or four columns use formatarr(5). Any other column
                                            ' stays at F3. For example, formatarr(4) = 2 turns
                                            ' 12.3456 into "12.35".
                                            If ((type = 1 And idx >= 0 And idx <= 2) Or (type = 2 And idx >= 0 And idx <= 3)) Then
                                                format = formatarr(4)
                                                areastr = "F" + format.ToString()
                                            ElseIf ((type = 1 And idx >= 3 And idx <= 5) Or (type = 2 And idx >= 4 And idx <= 7)) Then
                                                format = formatarr(5)
                                                areastr = "F" + format.ToString()
                                            End If
                                            vallist(valindex + idx) = CType(area, Double).ToString(areastr)
                                        End If
                                    End If
                                    ' For type 3, columns 1 and 3 show volume with formatarr(6) or
                                    ' (7) decimals. Columns 0 and 2 show area.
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
                                                vallist(valindex + idx) = CType(area, Double).ToString(areastr)
                                            End If
                                        End If
                                    ElseIf ((type = 3) AndAlso (xmlreader.GetAttribute("area") <> "")) Then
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
                                            vallist(valindex + idx) = CType(area, Double).ToString(areastr)
                                        End If
                                    End If
                                End If
                            Next
                        ElseIf (xmlreader.Name.ToLower() = "crosssect") And (Not xmlreader.IsStartElement()) Then
                            ' Stops at this station's closing tag. The outer loop then resumes,
                            ' and a later crosssect that matches again can overwrite these slots.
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
        filepath = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        If (filepath.Substring(filepath.Length - 1) <> "\") Then
            filepath = filepath + "\"
        End If
        filepath = filepath + "aecctbinfo.inf"
        Dim strarr As New ArrayList
        ' The old contents must be read and the reader closed before CreateText below truncates
        ' the same file. Reading stops at the first blank line, so a blank line mid-file changes
        ' the count and triggers the reset.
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
        ' Sections are always written in TYPE1, TYPE2, TYPE3 order because the fixed indices into
        ' strarr depend on it. Only the section for stype comes from vallist, which must hold 6, 8
        ' or 4 items for stype 1, 2 or 3. Any other stype leaves the file empty.
        If (stype = 1) Then
            sw.WriteLine("[TYPE1]")
            sw.WriteLine("c1=" + vallist(0))
            sw.WriteLine("c2=" + vallist(1))
            sw.WriteLine("c3=" + vallist(2))
            sw.WriteLine("d1=" + vallist(3))
            sw.WriteLine("d2=" + vallist(4))
            sw.WriteLine("d3=" + vallist(5))
            ' A complete file has exactly 21 lines: [TYPE1] header at 0 with values 1-6, [TYPE2]
            ' header at 7 with values 8-15, [TYPE3] header at 16 with values 17-20. Any other
            ' count, including a missing file, resets the other two sections to "=0".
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
    Sub readsetting(ByVal stype As Integer, ByRef vallist As ArrayList)
        Dim filepath As String
        filepath = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        If (filepath.Substring(filepath.Length - 1) <> "\") Then
            filepath = filepath + "\"
        End If
        filepath = filepath + "aecctbinfo.inf"

        Dim fileheader As String
        fileheader = "[TYPE" + CStr(stype) + "]"

        If (System.IO.File.Exists(filepath)) Then
            Dim streader As System.IO.StreamReader = System.IO.File.OpenText(filepath)
            Dim readstr As String = ""
            Dim readflg As Boolean = False
            readstr = streader.ReadLine()

            Dim index As Integer
            ' Values are appended after whatever vallist already holds, in file order. Collection
            ' stops at the first line under the header without "=", such as the next header, or at
            ' a blank line or end of file. If the file is missing, vallist is unchanged.
            Do While (Not readstr Is Nothing And readstr <> "")
                If (readstr.Equals(fileheader)) Then
                    readflg = True
                ElseIf (readflg = True And readstr.IndexOf("=") >= 0) Then
                    index = readstr.IndexOf("=")
                    ' Only the first "=" splits the line, so "d1=2" yields "2".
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
    Function getAlignmentName(ByVal filename As String) As String
        Dim xmlreader As New System.Xml.XmlTextReader(filename)
        Do While xmlreader.Read()
            xmlreader.MoveToElement()
            ' Returns the name of the first alignment element, or "" if there is none.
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
    Sub addtolist(ByRef docomlist As ArrayList, ByVal val As String)
        Dim idx As Integer
        Dim existflg As Boolean = False
        For idx = 0 To docomlist.Count - 1
            ' Ordinal, case-sensitive duplicate check. The first occurrence keeps its position.
            If (CType(docomlist(idx), String).Equals(val)) Then
                existflg = True
                Exit For
            End If
        Next
        If (existflg = False) Then
            docomlist.Add(val)
        End If
    End Sub
    Sub getcomlist(ByVal filename As String, ByRef comlist As ArrayList, ByRef comlist1 As ArrayList)
        Dim xmlreader As New System.Xml.XmlTextReader(filename)
        Do While xmlreader.Read()
            xmlreader.MoveToElement()
            ' Only the first materiallist is scanned, since the reader returns at its end tag.
            If (xmlreader.Name.ToLower() = "material") And (xmlreader.NodeType <> Xml.XmlNodeType.EndElement) Then
                ' Every material start element needs quantityType, because GetAttribute returns
                ' Nothing and ToLower would then throw. Cut names go into comlist1 and fill names
                ' into comlist, matching either the localized or the English label.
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
    End Sub
    Function processscale(ByVal val As Double, ByVal dimscale As Double) As Double
        ' For example, val = 2.5 with dimscale = 500 gives 1.25.
        processscale = val * dimscale / 1000
        Return processscale
    End Function
    Function processunits(ByVal val As Double, ByVal dimscale As Double) As Double
        processunits = val * dimscale
        Return processunits
    End Function
    ''' <summary>
    ''' The result is a three-element Double array returned as Object.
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
        ' When ishrdb is set, the label is the raw station formatted with stajd, without stapre.
        If (ishrdb = True) Then
            crossframestaname = sta.ToString(stajd)
        ElseIf (majorval <> 20) Then
            ' majorval must be positive, or this loop never ends. The loop leaves kp one past the
            ' major count. The 0.00001 tolerance rolls a station just below a multiple up to it,
            ' so 1999.999995 counts as major 2.
            Do While (kp * majorval <= Math.Abs(sta) + 0.00001)
                kplong = System.Math.Abs(Math.Abs(sta) - CType(kp * majorval, Double))
                kp = kp + 1
            Loop

            If (sta > 0) Then
                ' For example, sta = 1250 with majorval = 1000 gives kp = 2, a label of stapre +
                ' "1+250.000" with stajd "F3", and stapre + "1-250.000" for -1250.
                kplong = sta - CType(kp - 1, Double) * majorval
                tmpkp = kp - 1
                tsta = tmpkp.ToString() + "+" + kplong.ToString(stajd)
                crossframestaname = stapre + tsta
            ElseIf (sta = 0) Then
                kplong = 0
                tsta = "0+" + kplong.ToString(stajd)
                crossframestaname = stapre + tsta
            Else
                kplong = Math.Abs(Math.Abs(sta) - CType(kp - 1, Double) * majorval)
                tmpkp = kp - 1
                tsta = tmpkp.ToString() + "-" + kplong.ToString(stajd)
                crossframestaname = stapre + tsta
            End If
        Else
            ' When majorval is 20 there is no tolerance. For example, sta = 45 gives kp = 2 and a
            ' label of "2+5.000", and -45 gives "2-5.000".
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

End Class
