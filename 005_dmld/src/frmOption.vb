''' <summary>
''' An option dialog where SetData copies a COptionDm into the controls, the user edits them, and
''' GetData writes the choices back into the object. The 3D check box controls whether the Z-source
''' buttons are enabled, and the unit buttons depend on both that check box and the attribute
''' choice. UpdateControlEnabled reapplies this rule after loading and on each related change. The
''' settings button only closes the form, so the caller must read the results through GetData.
''' </summary>
Public Class frmOption

    Private Sub btn設定_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn設定.Click
        Me.Close()
    End Sub

    Private Sub UpdateControlEnabled()
        OptZokusei.Enabled = Chk3D.Checked
        OptZVal.Enabled = Chk3D.Checked
        ' The unit buttons are enabled only when 3D is checked and the attribute source is chosen;
        ' for example, with 3D on and OptZVal selected, all three are disabled.
        optZokuseiMM.Enabled = Chk3D.Checked And OptZokusei.Checked
        optZokuseiCM.Enabled = Chk3D.Checked And OptZokusei.Checked
        optZokuseiM.Enabled = Chk3D.Checked And OptZokusei.Checked
    End Sub

    ''' <summary>
    ''' One handler covers all three controls, so the enabled state follows any change to them.
    ''' </summary>
    Private Sub Chk3D_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk3D.CheckedChanged, OptZokusei.CheckedChanged, OptZVal.CheckedChanged
        Call UpdateControlEnabled()
    End Sub

    Public Sub SetData(ByVal DmOpt As COptionDm)
        ' Everything is enabled before the values are assigned, and the real enabled state is
        ' computed once all values are loaded.
        OptZokusei.Enabled = True
        OptZVal.Enabled = True
        optZokuseiMM.Enabled = True
        optZokuseiCM.Enabled = True
        optZokuseiM.Enabled = True

        Chk3D.Checked = DmOpt.drw3D
        OptZokusei.Checked = DmOpt.zokusei
        ' Set to the inverse of OptZokusei so exactly one Z source is selected.
        OptZVal.Checked = Not DmOpt.zokusei

        ' If ZokuseiUnit matches none of the cases, no unit button is changed.
        Select Case DmOpt.ZokuseiUnit
            Case COptionDm.eZokuseiUnit.mm : optZokuseiMM.Checked = True
            Case COptionDm.eZokuseiUnit.cm : optZokuseiCM.Checked = True
            Case COptionDm.eZokuseiUnit.m : optZokuseiM.Checked = True
        End Select

        Call UpdateControlEnabled()

        Select Case DmOpt.MapSym
            Case COptionDm.eMapSymbole.na : opt未挿入.Checked = True
            Case COptionDm.eMapSymbole.cir : opt円.Checked = True
            Case COptionDm.eMapSymbole.pnt : opt点.Checked = True
            Case COptionDm.eMapSymbole.no : opt分類番号.Checked = True
        End Select
    End Sub

    Public Sub GetData(ByRef DmOpt As COptionDm)
        If Chk3D.Checked Then
            DmOpt.drw3D = True
            If OptZokusei.Checked Then
                DmOpt.zokusei = True
            Else
                DmOpt.zokusei = False
            End If
        Else
            ' With 3D off, zokusei is forced to False whatever OptZokusei shows.
            DmOpt.zokusei = False
            DmOpt.drw3D = False
        End If
        ' The unit is read even when 3D is off, and it falls back to mm when neither m nor cm is
        ' checked.
        If optZokuseiM.Checked Then
            DmOpt.ZokuseiUnit = COptionDm.eZokuseiUnit.m
        ElseIf optZokuseiCM.Checked Then
            DmOpt.ZokuseiUnit = COptionDm.eZokuseiUnit.cm
        Else
            DmOpt.ZokuseiUnit = COptionDm.eZokuseiUnit.mm
        End If
        ' If none of the four symbol buttons is checked, MapSym keeps the value it already had.
        If opt未挿入.Checked Then
            DmOpt.MapSym = COptionDm.eMapSymbole.na
        ElseIf opt円.Checked Then
            DmOpt.MapSym = COptionDm.eMapSymbole.cir
        ElseIf opt点.Checked Then
            DmOpt.MapSym = COptionDm.eMapSymbole.pnt
        ElseIf opt分類番号.Checked Then
            DmOpt.MapSym = COptionDm.eMapSymbole.no
        End If

    End Sub

End Class
