''' <summary>The material choosers that JH1Opt, JH2Opt and MlitOpt share.</summary>
Module OptCombos

    ''' <summary>
    ''' Each combo lists "" (none) and then its names; the saved index in valinitlist is chosen
    ''' again while the list holds it, else none.
    ''' </summary>
    Sub fillcombos(ByVal combos() As System.Windows.Forms.ComboBox, ByVal names() As ArrayList, ByVal valinitlist As ArrayList)
        Dim idx As Integer
        For idx = 0 To combos.Length - 1
            combos(idx).Items.Clear()
            combos(idx).Items.Add("")
            combos(idx).Items.AddRange(names(idx).ToArray())
            combos(idx).SelectedIndex = 0
            If idx < valinitlist.Count AndAlso Val(valinitlist(idx)) < combos(idx).Items.Count Then
                combos(idx).SelectedIndex = Val(valinitlist(idx))
            End If
        Next
    End Sub

    ''' <summary>The chosen indices as Strings into vallist, the chosen names into returnlist.</summary>
    Sub readcombos(ByVal combos() As System.Windows.Forms.ComboBox, ByVal vallist As ArrayList, ByVal returnlist As ArrayList)
        vallist.Clear()
        returnlist.Clear()
        For Each combo As System.Windows.Forms.ComboBox In combos
            vallist.Add(CStr(combo.SelectedIndex))
            returnlist.Add(CStr(combo.SelectedItem))
        Next
    End Sub

End Module
