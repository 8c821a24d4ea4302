' Exports the boats shown in the results grid, limited to the displayed classes, through the
' export dialog. It does this by temporarily replacing the shared entry, class and finish arrays
' with filtered copies renumbered by grid row, then restoring the originals afterwards. An OK
' result in the dialog triggers a save before the restore. The timer is stopped for the whole
' swap, and text comparison makes the Scratch and reference matches case-insensitive.
Option Compare Text

Module resultatsWPF

    Public Sub CreerWPF()

        principal.Timer1.Stop()

        Dim i As Integer
        Dim j As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim K2 As Integer
        Dim ListX As Object
        Dim iNumManche As Integer
        Dim tablo_temp(10, 250) As String
        Dim tablotemp(,) As String

        K2 = 1

        'créé le tableau des concurrents
        For i = K2 To resultats.DataGridViewResultats.RowCount
            ' Grid row i fills column i of tablo_temp, so at most 250 rows fit; slot 0 holds the
            ' entry reference and slots 1 to 8 copy that entry's data.
            j = VoileVersReference(resultats.DataGridViewResultats.Item(1, i - 1).Value, nGroupe)

            tablo_temp(0, i) = j
            For X = 1 To 8
                tablo_temp(X, i) = inscrits(X, j)
            Next
        Next

        'recupération des classes affichées
        ReDim tablotemp(10, 10)
        Dim NumClasses As Integer = 0

        ' With Scratch selected, every listed class except Scratch is exported; otherwise only the
        ' selected classes are, at most 11 of them in tablotemp.
        If resultats.ListBoxClasses.SelectedItem = trans("Scratch") Then
            For Each ListX In resultats.ListBoxClasses.Items

                If CStr(ListX) <> trans("Scratch") Then

                    tablotemp(0, NumClasses) = CStr(ListX)
                    NumClasses = NumClasses + 1

                End If

            Next
        Else
            For Each ListX In resultats.ListBoxClasses.SelectedItems

                tablotemp(0, NumClasses) = CStr(ListX)
                NumClasses = NumClasses + 1

            Next
        End If


        'création des tableaux
        Dim sauvepointageManche(3999, 19, 9) As String

        ' NumClasses is reused here as a write position, so in each race the finishes of boats in
        ' the grid are packed to the front in their original order and all others are dropped.
        For iNumManche = 0 To 19

            NumClasses = 0

            For Y = 0 To 3999

                For K2 = 1 To 250

                    ' In Visual Basic a string equals Nothing when it is empty too, so blank slots
                    ' never match.
                    If pointageManche(Y, iNumManche, nGroupe) = tablo_temp(0, K2) And Not (tablo_temp(0, K2) = Nothing) Then

                        sauvepointageManche(NumClasses, iNumManche, 0) = pointageManche(Y, iNumManche, nGroupe)
                        NumClasses = NumClasses + 1

                    End If

                Next

            Next

        Next

        'création des numeros
        For iNumManche = 0 To 19
            For Y = 0 To 3999
                For K2 = 1 To 250

                    If sauvepointageManche(Y, iNumManche, 0) = tablo_temp(0, K2) And Not (tablo_temp(0, K2) = Nothing) Then

                        ' Each kept finish takes the grid row number of the boat it holds, once, so
                        ' the third grid row exports as boat 3.
                        sauvepointageManche(Y, iNumManche, 0) = K2
                        ' Stopping at the first match keeps the new row number from being compared
                        ' again and rewritten by a later row whose reference equals it.
                        Exit For

                    End If

                Next
            Next
        Next
        ' This runs only after the lookup above, which still needed the original references.
        For K2 = 1 To 250
            If Not (tablo_temp(0, K2) = Nothing) Then tablo_temp(0, K2) = K2
        Next

        ' A race with no kept finish gets 250 in its first slot.
        For iNumManche = 0 To nombreManches - 1
            If sauvepointageManche(0, iNumManche, 0) = Nothing Then
                sauvepointageManche(0, iNumManche, 0) = 250
            End If
        Next


        ' Array.Clone returns separate arrays, so the clears below leave these saved copies
        ' intact.
        Dim sauveinscrits(,) As String = CType(inscrits.Clone, String(,))
        Dim sauvepointageManche2(,,) As String = CType(pointageManche.Clone, String(,,))
        Dim sauvegroupeclasses(,) As String = CType(groupeClasses.Clone, String(,))
        Dim sauvelaCompet As competition = New competition
        sauvelaCompet = laCompet


        Array.Clear(inscrits, 0, 250)
        inscrits = CType(tablo_temp.Clone, String(,))
        Array.Clear(groupeClasses, 0, 9)
        groupeClasses = CType(tablotemp.Clone, String(,))
        Array.Clear(pointageManche, 0, 3999)
        pointageManche = CType(sauvepointageManche.Clone, String(,,))

        ' The dialog and the optional save see only the filtered, renumbered data.
        DialogExportWPF.ShowDialog()
        If DialogExportWPF.DialogResult = Windows.Forms.DialogResult.OK Then
            identitecompet.SauvegardeSurDemande()
        End If

        Array.Clear(inscrits, 0, 250)
        inscrits = CType(sauveinscrits.Clone, String(,))
        Array.Clear(groupeClasses, 0, 9)
        groupeClasses = CType(sauvegroupeclasses.Clone, String(,))
        Array.Clear(pointageManche, 0, 3999)
        pointageManche = CType(sauvepointageManche2.Clone, String(,,))

        laCompet = sauvelaCompet
        ' The first two Chr(191)-separated fields of categories give back the file name detail and
        ' the rule option.
        If laCompet.categories IsNot Nothing Then
            Dim SauveNom() As String = laCompet.categories.Split(Chr(191))
            DetailNomFichier = SauveNom(0)
            optRegleChar = CInt(SauveNom(1))
        End If

        principal.Timer1.Start()

    End Sub


End Module
