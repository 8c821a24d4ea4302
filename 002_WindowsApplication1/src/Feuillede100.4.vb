' Handles corrections on the 100-passage sheet grid, plus a search button. A right-click on a
' filled cell opens a context menu. Its three replacement handlers swap the number in one cell, in
' every slot of the current round, or in every round of group nGroupe. Each handler first checks
' that the typed number belongs to a registrant of one of the group's ten class slots, then stores
' that registrant's row in pointageManche. It then writes log lines and semicolon-separated
' history entries, saves, rebuilds the ranking, redraws the current page and reselects the clicked
' cell. Option Compare Text makes every = on strings below ignore letter case.
Option Compare Text
Option Strict Off
Option Explicit On
Partial Public Class feuillede100
    Inherits System.Windows.Forms.Form

    '*********************** Propriétés privées ***********************

    '********************* Fonctions privées *****************

    Private Sub LenuméroséléctionnéToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LenuméroséléctionnéToolStripMenuItem.Click

        ' Replaces the number in the selected cell only. Unlike the two handlers below, it asks
        ' for no confirmation and loops over nothing.
        Dim anciennumero As String
        Dim index As Integer
        Dim nouveauNumtext As String
        Dim feuille100 As Integer
        Dim index2 As Integer
        Dim MsgTXT As String
        Dim x As Integer

        beepBeep()
        ' The displayed text is kept only for the log line and the history entry; the grid array
        ' itself receives a registrant row, not this text.
        anciennumero = DataGridView1.CurrentCell.Value
        ' InputBox returns an empty string on Cancel, and also on OK with nothing typed, so both
        ' cases end the handler below.
        nouveauNumtext = InputBox(trans("ParQuelNumVoulRempl") & " " & CStr(DataGridView1.CurrentCell.Value) & trans("?"), "WindPointage")
        '*********** Le bouton  ANNULER a été choisi **************
        If nouveauNumtext = "" Then
            ' Nothing has been changed or logged yet at this point.
            Exit Sub
        End If

        '*******************************************************************************************
        '*************************** Cherche le numéro dans la classe  *****************************
        '*******************************************************************************************

        '*********** Vérifie que le numero sélectionné est dans cette classe. Si OK affecte la valeur à index
        For index = 1 To 250
            ' A row matches when column 5 equals the typed text and column 3 equals any of the ten
            ' class slots of group nGroupe. Only rows 1 to 250 are searched, and the first match
            ' wins, so if two registrants of the group share a number, the lower row is used.
            If (inscrits(5, index) = UCase(nouveauNumtext)) AndAlso ((inscrits(3, index) = groupeClasses(nGroupe, 0)) Or _
                                                                 (inscrits(3, index) = groupeClasses(nGroupe, 1)) Or _
                                                                 (inscrits(3, index) = groupeClasses(nGroupe, 2)) Or _
                                                                 (inscrits(3, index) = groupeClasses(nGroupe, 3)) Or _
                                                                 (inscrits(3, index) = groupeClasses(nGroupe, 4)) Or _
                                                                 (inscrits(3, index) = groupeClasses(nGroupe, 5)) Or _
                                                                 (inscrits(3, index) = groupeClasses(nGroupe, 6)) Or _
                                                                 (inscrits(3, index) = groupeClasses(nGroupe, 7)) Or _
                                                                 (inscrits(3, index) = groupeClasses(nGroupe, 8)) Or _
                                                                 (inscrits(3, index) = groupeClasses(nGroupe, 9))) Then
                ' Leaves index on the matching registrant row, which is the value written into
                ' pointageManche below.
                Exit For
            End If
        Next
        ' When no row matches, the For loop ends with its counter one past the bound, so 251 is
        ' the not-found signal. The grid and the arrays are then left unchanged.
        If index = 251 Then
            beepBeep()
            MsgBox("  " & UCase(nouveauNumtext) & " " & trans("pasInscrCetteCla"))
            ' This failure is logged with the group's class name from listeClasses.
            LogMessages(Now & " " & trans("EchecRemplFeuil100") & " " & UCase(nouveauNumtext) & " " & trans("pasInscrLaCla") & " " & listeClasses(nGroupe) & ". " & trans("PasDeModif"))
            Exit Sub
            End If

        '*******************************************************************************************
        '********************** Remplacement dans le tableau d'enregistrement **********************
        '*******************************************************************************************


        Xposition = DataGridView1.CurrentCellAddress.X
        ' Xposition and Yposition are saved before the redraw at the end so the same cell can be
        ' reselected afterwards.
        Yposition = DataGridView1.CurrentCellAddress.Y
        ' A page shows 100 passages as four blocks of 25 rows, with the numbers in columns 1, 4, 7
        ' and 10. Each column adds its block offset of 0, 25, 50 or 75 to the row.
        Select Case DataGridView1.CurrentCellAddress.X
            Case Is = 1
                index2 = DataGridView1.CurrentCellAddress.Y
            Case Is = 4
                ' Example: a cell in column 4, row 10 gives index2 35.
                index2 = DataGridView1.CurrentCellAddress.Y + 25
            Case Is = 7
                index2 = DataGridView1.CurrentCellAddress.Y + 50
            Case Is = 10
                index2 = DataGridView1.CurrentCellAddress.Y + 75
        End Select

        ' Adds the page offset. Example: column 7, row 3 gives index2 53, so on page 2 feuille100
        ' is 53 + 200 = 253, which the log shows as passage 254.
        feuille100 = index2 + 100 * numPageFeuille100
        ' The slot is addressed by passage, round and group, and it holds the registrant row found
        ' above. That is why the other two handlers compare slots against a row from
        ' VoileVersReference rather than against text.
        pointageManche(feuille100, nManche, nGroupe) = index

        '*******************************************************************************************
        '********************** Enregistrement dans le log des erreurs *****************************
        '*******************************************************************************************
        LogMessages(Now & " " & trans("RemplFeuil100") & " " & anciennumero & " " & trans("devient") & " " & UCase(nouveauNumtext) & " " & trans("classe") & " " _
            & listeClasses(nGroupe) & " " & trans("manche") & " " & (nManche + 1) & " " & trans("passageNo") & " " & (feuille100 + 1))

        '*******************************************************************************************
        '*********************************** Historique ********************************************
        '*******************************************************************************************
        MsgTXT = "remplace" & ";" _
              & "lenumérosélectionné" & ";" _
              & feuille100 & ";" _
              & x & ";" _
              & anciennumero & ";" _
              & nouveauNumtext & ";" _
              & nGroupe & ";" _
              & nManche & ";" _
              & numPageFeuille100 & ";" _
              & Xposition & ";" _
              & Yposition
        ' The history fields, in order, are: action, scope, passage slot, x (left at 0 in this
        ' handler), old text, new text, group, round, page, column and row. HistoriqueAnnulF100
        ' receives them as one string.
        HistoriqueAnnulF100(MsgTXT)

        ' Runs only after pointageManche has been changed, so the save and the ranking both see
        ' the new value.
        identitecompet.sauvegarde()
        pointage.refaireleclassement()
        ' Redraws the page that was shown, numPageFeuille100, rather than returning to the first
        ' page.
        afficherfeuille100(numPageFeuille100)
        ' Restores the selection on the cell the user right-clicked, using the position saved
        ' before the redraw.
        DataGridView1.Item(Xposition, Yposition).Selected = True

    End Sub


    Private Sub CenumérodanstoutelamancheToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CenumérodanstoutelamancheToolStripMenuItem.Click

        ' Replaces every occurrence of the selected registrant in round nManche of group nGroupe,
        ' after an OK/Cancel confirmation.
        Dim anciennumero As String
        Dim nouveauNum, index As Integer
        Dim nouveauNumNom As String
        Dim MsgTXT, c2 As String
        Dim patient, x As Integer
        ' Counts replacements from 0. Each history entry carries the running count, so the first
        ' replaced slot records 1, the second 2, and so on.
        Dim nbchangement As Integer = 0
        ' The confirmation text is built from five parts, with the old number first and the new
        ' one last.
        Dim message(4) As String

        '*******************************************************************************************
        '*************************************** Saisie des variables ******************************
        '*******************************************************************************************

        beepBeep()
        ' Read again after validation; only the prompt and the log use it before then.
        anciennumero = DataGridView1.CurrentCell.Value
        nouveauNumNom = InputBox(trans("ParQuelNumVoulRempl") & " " & CStr(DataGridView1.CurrentCell.Value) & trans("?"), "WindPointage")
        '*********** Le bouton  ANNULER a été choisi **************
        If nouveauNumNom = "" Then
            Exit Sub
        End If

        '*******************************************************************************************
        '*************************** Cherche le numéro dans la classe  *****************************
        '*******************************************************************************************

        '*********** Vérifie que le numero sélectionné est dans cette classe. Si OK affecte la valeur à nouveauNum
        For nouveauNum = 1 To 250
            ' Same registrant lookup as the single-cell handler; here the loop variable nouveauNum
            ' ends as the row to store.
            If (inscrits(5, nouveauNum) = UCase(nouveauNumNom)) AndAlso ((inscrits(3, nouveauNum) = groupeClasses(nGroupe, 0)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 1)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 2)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 3)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 4)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 5)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 6)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 7)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 8)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 9))) Then
                Exit For
            End If
        Next
        ' The counter is 251 only when the loop ran past every row without a match, so the
        ' confirmation is never shown for a number outside the group.
        If nouveauNum = 251 Then
            beepBeep()
            MsgBox("  " & UCase(nouveauNumNom) & " " & trans("pasInscrCetteCla"))
            LogMessages(Now & " " & trans("EchecRemplFeuil100") & " " & UCase(nouveauNumNom) & " " & trans("pasInscrLaCla") & " " & listeClasses(nGroupe) & ". " & trans("PasDeModif"))
            Exit Sub
            End If

        '*******************************************************************************************
        '************************** On vérifie que le concurrent est bien dans la liste ************
        '*******************************************************************************************

        Xposition = DataGridView1.CurrentCellAddress.X
        Yposition = DataGridView1.CurrentCellAddress.Y
        ' Only a value that passed the lookup above reaches the exact lookup that follows.
        anciennumero = DataGridView1.CurrentCell.Value
        ' The cell shows the registrant's stored number, so the exact lookup within the group finds
        ' that registrant, or -1.
        index = VoileVersReference(anciennumero, nGroupe)
        '*********** Renvoie l'affichage que tu veux valider cette opération (par rapport à l'ancien)... ***********
        message(0) = anciennumero
        message(1) = " "
        message(2) = trans("vaEtreRemplTteMan")
        message(3) = " "
        message(4) = nouveauNumNom
        ' MsgBox returns a MsgBoxResult. Cancel exits before any log line or array change, so only
        ' OK proceeds.
        patient = MsgBox(message(0) & message(1) & message(2) & message(3) & message(4), MsgBoxStyle.OkCancel)
        If patient = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        c2 = Nothing

        '*******************************************************************************************
        '********************** Enregistrement dans le log des erreurs *****************************
        '*******************************************************************************************
        SeparateurLog()
        ' This summary line, and the per-slot LogEnRetrait lines written in the loop, are framed
        ' by SeparateurLog calls before and after the loop.
        LogMessages(Now & " " & trans("RemplFeuil100") & " " & anciennumero & " " & trans("devient") & " " & UCase(nouveauNumNom) & " " & trans("dansTteLaMan") & " " & (nManche + 1) & " " _
                    & trans("classe") & " " & listeClasses(nGroupe))


        '*******************************************************************************************
        '********************** Remplacement dans le tableau d'enregistrement **********************
        '*******************************************************************************************

        For x = 0 To 3999
            '********* La case contient l'ancien numéro a été tapé, c'est la ligne que l'on est en train de remplacer
            If CInt(pointageManche(x, nManche, nGroupe)) = index Then
                '********* On remplace le numéro par la nouvelle valeur *********
                pointageManche(x, nManche, nGroupe) = nouveauNum
                ' The loop scans all 4000 passage slots of the round, and a slot matches when its
                ' stored row, converted by CInt, equals index. Example: if that row sits at slots
                ' 4 and 39, both become nouveauNum, the log shows passages 5 and 40, and
                ' nbchangement ends at 2.
                nbchangement = nbchangement + 1
                '*******************************************************************************************
                '********************** Enregistrement dans le log des erreurs *****************************
                '*******************************************************************************************

                LogEnRetrait(trans("RemplFeuil100") & " " & anciennumero & " " & trans("devient") & " " & UCase(nouveauNumNom) & " " _
                             & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("manche") & " " & (nManche + 1) & " " _
                             & trans("passageNo") & " " & (x + 1))
                '*******************************************************************************************
                '*********************************** Historique ********************************************
                '*******************************************************************************************
                MsgTXT = "remplace" & ";" _
                                               & "danstoutelamanche" & ";" _
                                               & x & ";" _
                                               & nbchangement & ";" _
                                               & anciennumero & ";" _
                                               & UCase(nouveauNumNom) & ";" _
                                               & nGroupe & ";" _
                                               & nManche & ";" _
                                               & numPageFeuille100 & ";" _
                                               & Xposition & ";" _
                                               & Yposition
                ' Writes one history entry per replaced slot, recording the slot and the running
                ' count. The page, column and row always stay those of the clicked cell.
                HistoriqueAnnulF100(MsgTXT)
            End If
        Next

        ' The closing separator is written even when no slot matched.
        SeparateurLog()

        ' Same refresh order as the single-cell handler: save, rebuild the ranking, redraw the
        ' page, then reselect the cell.
        identitecompet.sauvegarde()
        pointage.refaireleclassement()
        afficherfeuille100(numPageFeuille100)
        DataGridView1.Item(Xposition, Yposition).Selected = True

    End Sub

    Private Sub CenumérodanstoutelacourseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CenumérodanstoutelacourseToolStripMenuItem.Click

        ' Works like the round handler, but scans every round of the group, from 0 to
        ' CompteManches(nGroupe) - 1, with a single confirmation.
        Dim anciennumero As String
        Dim nouveauNum, index As Integer
        Dim nouveauNumNom As String
        Dim passagedebut, manchedebut As Integer
        Dim MsgTXT As String
        Dim patient As Integer
        ' Has no initializer, so it starts at 0 as an Integer local. It is never reset, so the
        ' count keeps running across all rounds rather than restarting in each one.
        Dim nbchangement As Integer
        Dim message(4) As String

        '*******************************************************************************************
        '*************************************** Saisie des variables ******************************
        '*******************************************************************************************

        beepBeep()
        ' The prompt reads CurrentCell directly, because anciennumero is only filled after
        ' validation.
        nouveauNumNom = InputBox(trans("ParQuelNumVoulRempl") & " " & CStr(DataGridView1.CurrentCell.Value) & trans("?"), "WindPointage")
        '*********** Le bouton  ANNULER a été choisi **************
        If nouveauNumNom = "" Then
            Exit Sub
        End If

        '*******************************************************************************************
        '*************************** Cherche le numéro dans la classe  *****************************
        '*******************************************************************************************

        '*********** Vérifie que le numero sélectionné est dans cette classe. Si OK affecte la valeur à nouveauNum
        For nouveauNum = 1 To 250
            ' Same lookup over rows 1 to 250 within the ten class slots of the group.
            If (inscrits(5, nouveauNum) = UCase(nouveauNumNom)) AndAlso ((inscrits(3, nouveauNum) = groupeClasses(nGroupe, 0)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 1)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 2)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 3)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 4)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 5)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 6)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 7)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 8)) Or _
                                                                 (inscrits(3, nouveauNum) = groupeClasses(nGroupe, 9))) Then
                Exit For
            End If
        Next
        ' The value 251 means no registrant of the group carries the typed number, so nothing is
        ' changed.
        If nouveauNum = 251 Then
            beepBeep()
            MsgBox("  " & UCase(nouveauNumNom) & " " & trans("pasInscrCetteCla"))
            LogMessages(Now & " " & trans("EchecRemplFeuil100") & " " & UCase(nouveauNumNom) & " " & trans("pasInscrLaCla") & " " & listeClasses(nGroupe) & ". " & trans("PasDeModif"))
            Exit Sub
            End If

        '*******************************************************************************************
        '************************** On vérifie que le concurrent est bien dans la liste ************
        '*******************************************************************************************

        Xposition = DataGridView1.CurrentCellAddress.X
        Yposition = DataGridView1.CurrentCellAddress.Y
        ' Holds the displayed number, which the exact lookup turns into the registrant row to
        ' search for.
        anciennumero = DataGridView1.CurrentCell.Value
        ' The cell shows the registrant's stored number, so the exact lookup within the group finds
        ' that registrant, or -1.
        index = VoileVersReference(anciennumero, nGroupe)
        '*********** Renvoie l'affichage que tu veux valider cette opération (par rapport à l'ancien)... ***********
        message(0) = anciennumero
        message(1) = " "
        message(2) = trans("vaEtreRemplTtesMan")
        message(3) = " "
        message(4) = nouveauNumNom
        ' Cancel leaves every round untouched and writes no log line.
        patient = MsgBox(message(0) & message(1) & message(2) & message(3) & message(4), MsgBoxStyle.OkCancel)
        If patient = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        '*******************************************************************************************
        '********************** Enregistrement dans le log des erreurs *****************************
        '*******************************************************************************************
        SeparateurLog()
        ' Summary line for the whole race, framed by the SeparateurLog calls before the loop and
        ' after it.
        LogMessages(Now & " " & trans("RemplFeuil100") & " " & anciennumero & " " & trans("devient") & " " & UCase(nouveauNumNom) & " " & trans("dansTtesLesMan") & " " _
                & trans("classe") & " " & listeClasses(nGroupe))

        '*******************************************************************************************
        '********************** Remplacement dans le tableau d'enregistrement **********************
        '*******************************************************************************************

        For manchedebut = 0 To CompteManches(nGroupe) - 1
            ' The outer loop runs over rounds and the inner loop over the 4000 slots of each
            ' round. Example: with CompteManches 3, rounds 0, 1 and 2 are scanned, 12000 slots in
            ' all.
            For passagedebut = 0 To 3999

                '********* La case contient l'ancien numéro a été tapé, c'est la ligne que l'on est en train de remplacer
                If CInt(pointageManche(passagedebut, manchedebut, nGroupe)) = index Then
                    '********* On remplace le numéro par la nouvelle valeur *********
                    pointageManche(passagedebut, manchedebut, nGroupe) = nouveauNum
                    ' Example: two matches in round 0 and one in round 2 record counts 1, 2 and 3.
                    nbchangement = nbchangement + 1

                    '*******************************************************************************************
                    '********************** Enregistrement dans le log des erreurs *****************************
                    '*******************************************************************************************
                    LogEnRetrait(anciennumero & " " & trans("estRemplPar") & " " & UCase(nouveauNumNom) & " " & trans("atPassageN") & " " & (passagedebut + 1) & " " _
                    & trans("manche") & " " & (manchedebut + 1) & " " & trans("classe") & " " & listeClasses(nGroupe))

                    '*******************************************************************************************
                    '*********************************** Historique ********************************************
                    '*******************************************************************************************
                    MsgTXT = "remplace" & ";" _
                                               & "danstoutelacourse" & ";" _
                                               & passagedebut & ";" _
                                               & nbchangement & ";" _
                                               & anciennumero & ";" _
                                               & UCase(nouveauNumNom) & ";" _
                                               & nGroupe & ";" _
                                               & manchedebut & ";" _
                                               & numPageFeuille100 & ";" _
                                               & Xposition & ";" _
                                               & Yposition
                    ' Records manchedebut, so each entry names the round it changed, not the round
                    ' nManche currently shown.
                    HistoriqueAnnulF100(MsgTXT)
                End If
            Next
        Next

        ' The closing separator comes after all rounds have been scanned.
        SeparateurLog()

        ' The save and the ranking run once after every round has been changed, not once per
        ' replacement.
        identitecompet.sauvegarde()
        pointage.refaireleclassement()
        afficherfeuille100(numPageFeuille100)
        ' Reselects the clicked cell on the redrawn page.
        DataGridView1.Item(Xposition, Yposition).Selected = True

    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        ' The prompt lists * and ? with their explanations. The text itself is stored as typed,
        ' and how it is matched is left to afficherfeuille100.
        Dim texte As String
        texte = InputBox(trans("QuelNumVoileRech") & vbCrLf & vbCrLf & _
                         "* " & trans("remplPartieNum") & _
                         vbCrLf & "? " & trans("remplCarac"), "WindPointage")
        '*********** Le bouton  ANNULER a été choisi **************
        If texte = "" Then
            ' A cancelled or empty prompt leaves the search list and the page unchanged.
            Exit Sub
        End If
        ' The text is added, so entries from earlier searches remain in VoilesRecherchées.
        VoilesRecherchées.Add(texte)
        ' The redraw stays on the current page.
        afficherfeuille100(numPageFeuille100)
        Call Beep()

    End Sub


    Private Sub DataGridView1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick

        ' Only the right button opens a menu; left clicks keep the grid's own behaviour.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' Row -1 is the column header row, which has no cell to act on.
            If e.RowIndex = -1 Then Exit Sub
            ' A click on the row header gives column -1, which matches no case, so no menu opens.
            Select Case e.ColumnIndex
                ' These are the number columns that the replacement handlers above map to block
                ' offsets 0, 25, 50 and 75.
                Case 1, 4, 7, 10
                    ' CStr of an empty Value gives an empty string, equal to vbNullString, so
                    ' blank cells open no menu.
                    If CStr(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) <> vbNullString Then
                        Me.DataGridView1.Item(e.ColumnIndex, e.RowIndex).Selected = True
                        ' Opens the menu at the pointer's screen position.
                        Me.ContextMenuStrip1.Show(System.Windows.Forms.Control.MousePosition)
                    End If
                ' The columns next to the number columns get the second menu, under the same
                ' blank-cell rule.
                Case 2, 5, 8, 11
                    If CStr(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) <> vbNullString Then
                        Me.DataGridView1.Item(e.ColumnIndex, e.RowIndex).Selected = True
                        Me.ContextMenuStrip2.Show(System.Windows.Forms.Control.MousePosition)
                    End If

            End Select
        End If

    End Sub


End Class
