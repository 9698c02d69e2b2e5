''' <summary>
''' 国土交通省: which material of the report fills each of the cut area, cut volume, fill area and fill
''' volume cells. The caller sets valinitlist (the saved indices), comlist (fill names) and comlist1
''' (cut names) before showing it, and reads vallist (the chosen indices) and returnlist (the chosen
''' names, "" for none) after OK.
''' </summary>
Public Class MlitOpt

    Public valinitlist As New ArrayList
    Public comlist As New ArrayList
    Public comlist1 As New ArrayList
    Public vallist As New ArrayList
    Public returnlist As New ArrayList

    Private Function combos() As System.Windows.Forms.ComboBox()
        Return New System.Windows.Forms.ComboBox() {CutAreaCombo, CutVolumeCombo, FillAreaCombo, FillVolumeCombo}
    End Function

    Private Sub MlitOpt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call fillcombos(combos(), New ArrayList() {comlist1, comlist1, comlist, comlist}, valinitlist)
    End Sub

    Private Sub DoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoButton.Click
        Call readcombos(combos(), vallist, returnlist)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
