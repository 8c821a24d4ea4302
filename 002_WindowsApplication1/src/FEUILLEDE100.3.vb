' Shows one manche's pointage list for the current class group as pages of 100 entries, laid out
' as four blocks of 25 rows with the entries in grid columns 1, 4, 7 and 10. The user can page
' through the list, switch manches, highlight searched values, and delete or insert entries. Each
' edit works directly on the shared array pointageManche(position, manche, group) by shifting the
' positions after it. It then calls pointage.refaireleclassement, redraws through
' afficherfeuille100, reselects the edited cell, logs, saves with identitecompet.sauvegarde and
' pushes a semicolon-separated record to annulerF100 for undo. Option Compare Text makes string
' equality and Like matching in this file case-insensitive.
Option Compare Text

Imports WindowsApplication1.declarations

Partial Public Class feuillede100
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Besides translating every caption, resets the undo stack so undo never reaches operations
    ''' from an earlier opening, and starts on the first manche and first page.
    ''' </summary>
    Private Sub feuillede100_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.InséreraudessusToolStripMenuItem.Text = declarations.trans("Inserer")
        Me.AudessusduNToolStripMenuItem.Text = declarations.trans("AuDessusN")
        Me.AudessousduNToolStripMenuItem.Text = declarations.trans("AuDessousN")
        Me.SupprimerToolStripMenuItem.Text = declarations.trans("Supprimer")
        Me.ChercherToolStripMenuItem.Text = declarations.trans("Chercher")
        Me.StopperLaRechercheToolStripMenuItem.Text = declarations.trans("StopLaRech")
        Me.RemplacerToolStripMenuItem.Text = declarations.trans("Remplacer")
        Me.LenuméroséléctionnéToolStripMenuItem.Text = declarations.trans("LeNumSelecSeult")
        Me.CenumérodanstoutelamancheToolStripMenuItem.Text = declarations.trans("CeNumDansTteMan")
        Me.CenumérodanstoutelacourseToolStripMenuItem.Text = declarations.trans("CeNumDansTteCourse")
        Me.DisqualifierToolStripMenuItem.Text = declarations.trans("Disqualifier")
        Me.CeCharPourCetteMancheToolStripMenuItem.Text = declarations.trans("CeCharPourCetteMan")
        Me.CeCharPourTouteLesManchesToolStripMenuItem.Text = declarations.trans("CeCharPourTtesMan")
        Me.Button6.Text = declarations.trans("Rechercher")
        Me.CheckBox1.Text = declarations.trans("SurlignerPrem")
        Me.RadioButton1.Text = declarations.trans("Vide")
        Me.RadioButton2.Text = declarations.trans("NbTours")
        Me.RadioButton3.Text = declarations.trans("Place")
        Me.GroupBox1.Text = declarations.trans("ColonInfo")
        Me.Label5.Text = declarations.trans("ControleArrivee")
        Me.ChercherToolStripMenuItem1.Text = declarations.trans("Chercher")
        Me.AnnulationToolStripMenuItem.Text = declarations.trans("Annuler")
        Me.AnnulerDernièreOpérationToolStripMenuItem.Text = declarations.trans("AnnuDernOp")
        Me.ImportToolStripMenuItem.Text = declarations.trans("Importer")
        Me.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem.Text = declarations.trans("CollerColCopierWin")
        Me.FichierTXTToolStripMenuItem1.Text = declarations.trans("FichierTxt")
        Me.ExportToolStripMenuItem.Text = declarations.trans("Exporter")
        Me.CopierDansLePressePapierToolStripMenuItem.Text = declarations.trans("CopierPressPap1Col")
        Me.FichierTXTToolStripMenuItem.Text = declarations.trans("versFicTxtUneCol")
        Me.ExporterVerExcelToolStripMenuItem.Text = declarations.trans("versFicExcelMisePage")
        Me.VersFichierOpenOfficeCalcToolStripMenuItem.Text = declarations.trans("versFicOOCMisePage")
        Me.TSBenregistrer.Text = declarations.trans("Enregistrer")
        Me.TSMretour.Text = declarations.trans("RetourMenuPrin")
        Me.TSMretour.ToolTipText = declarations.trans("RetourMenuPrin")
        Me.GroupBox2.Text = declarations.trans("Pages")
        Me.GroupBox3.Text = declarations.trans("Manches")
        Me.Button7.Text = declarations.trans("StopRech")
        Me.Text = declarations.trans("CorrecFeuil100") & " - WindPointage"

        annulerF100.PileOperationsF100.Clear()
        nManche = 0
        ' The manche count is refreshed before the first display so the later arrow logic sees the
        ' current nombreManches.
        classementgeneral.compterlesmanches()
        afficherfeuille100(0)
        Dim hauteur As Integer
        hauteur = Screen.PrimaryScreen.WorkingArea.Height
        ' Screens whose working area is under 605 pixels tall get a shorter form and grid so the
        ' window still fits.
        If hauteur < 605 Then
            Me.Size = New Size(886, 600)
            DataGridView1.Size = New Size(627, 505)
        Else
            Me.Size = New Size(886, 677)
            DataGridView1.Size = New Size(627, 573)
        End If
    End Sub

    ''' <summary>
    ''' Button3/Button4 step between manches and Button2/Button1/Button5 between pages; each is
    ''' shown only when there is somewhere to go.
    ''' </summary>
    Public Sub gestionfleches()
        ' gestion des flèches et du nombre maximum de manches
        Select Case nManche + 1
            Case 1
                Button3.Visible = False
                If nombreManches = 1 Then Button4.Visible = False Else Button4.Visible = True
            Case 2 To (19)
                Button3.Visible = True
                ' Example: with 5 manches, on manche 4 (nManche 3) the next arrow shows; on manche
                ' 5 it hides.
                If (nManche + 1) < nombreManches Then Button4.Visible = True Else Button4.Visible = False
            Case 20
                Button3.Visible = True
                Button4.Visible = False
        End Select

        ' A negative page number matches no case, so the page buttons keep their previous state.
        Select Case numPageFeuille100
            Case 0
                Button2.Visible = False 'page-
                If nbCompte > 100 Then
                    Button1.Visible = True 'Page+
                    Button5.Visible = True
                Else
                    Button1.Visible = False
                    Button5.Visible = False
                End If
            Case Is > 0
                Button2.Visible = True
                ' Page+ stays visible while entries remain beyond the current page. Example:
                ' nbCompte 250 on page index 1 gives 250 - 200 = 50 > 0, so it shows; on page
                ' index 2, 250 - 300 is negative, so it hides.
                If nbCompte - (numPageFeuille100 + 1) * 100 > 0 Then
                    Button1.Visible = True 'page+
                    Button5.Visible = True
                Else
                    Button1.Visible = False
                    Button5.Visible = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Kept as a single entry point so every caller redraws a page the same way, through
    ''' MarquagePremier.
    ''' </summary>
    Public Sub afficherfeuille100(ByVal page As Integer)
        MarquagePremier(page)
    End Sub

    ''' <summary>
    ''' Colours every visible cell that matches any pattern in VoilesRecherchées. It scans the 25
    ''' rows of the four entry columns (1, 4, 7, 10).
    ''' </summary>
    Private Sub RechercheVoile()
        Dim jColonne As Integer
        Dim j As Integer
        Dim nomBateau As String

        For nVoile As Integer = 0 To VoilesRecherchées.Count - 1

            For jVoile As Integer = 0 To 24
                For jColonne = 1 To 10 Step 3
                    nomBateau = CStr(DataGridView1.Item(jColonne, jVoile).Value)
                    If nomBateau IsNot Nothing Then
                        ' Patterns take colours in turn from a palette of five, so the sixth
                        ' pattern reuses the first colour.
                        j = nVoile Mod 5
                        ' The stored value is used as a Like pattern, so characters such as *, ?
                        ' or # in it act as wildcards. Under Option Compare Text, case is ignored.
                        If nomBateau Like CStr(VoilesRecherchées(nVoile)) Then
                            DataGridView1.Item(jColonne, jVoile).Style.BackColor = CouleursVoilesRecherchées(j)
                            DataGridView1.Item(jColonne, jVoile).Style.ForeColor = Color.Black
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' The page index is 0-based, while the label shows it 1-based.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '>>>> Passage page suivante sur feuille 100
        numPageFeuille100 = numPageFeuille100 + 1
        Label6.Text = declarations.trans("Page") & " " & CStr(numPageFeuille100 + 1)
        afficherfeuille100(numPageFeuille100)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '<<<< Passage page précédente sur feuille 100
        numPageFeuille100 = numPageFeuille100 - 1
        Label6.Text = declarations.trans("Page") & " " & CStr(numPageFeuille100 + 1)
        afficherfeuille100(numPageFeuille100)
    End Sub

    ''' <summary>
    ''' Moving to another manche always restarts at its first page. Any exception is swallowed and
    ''' the click simply does nothing.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try
            '>> manche suivante sur feuille100
            nManche = nManche + 1
            numPageFeuille100 = 0

            '  gestion des flèches et du nombre maximum de manches
            Label2.Text = declarations.trans("Manche:") & " " & CStr(nManche + 1)
            Label7.Text = declarations.trans("Manche") & " " & CStr(nManche + 1)
            numPageFeuille100 = 0
            afficherfeuille100(0)
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of Button4_Click. If an exception occurs, nManche may already be decremented while
    ''' the labels and grid are not refreshed.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '<< manche précédente sur feuille 100
        Try
            nManche = nManche - 1

            Label2.Text = declarations.trans("Manche:") & " " & CStr(nManche + 1)
            numPageFeuille100 = 0

            Label7.Text = declarations.trans("Manche") & " " & CStr(nManche + 1)
            '  gestion des flèches et du nombre maximum de manches
            afficherfeuille100(0)
        Catch ex As Exception
            Exit Sub 'on évite ainsi le flash du compteur de boucle à chaque évènement du clavier
        End Try
    End Sub

    ''' <summary>
    ''' Scans the 20 manche slots for this group and returns the index of the first one whose
    ''' position 0 is unset. That index equals the number of leading manches already holding at
    ''' least one entry.
    ''' </summary>
    Private Function NombreManchesdeNumClasse() As Integer
        ' renvoie le nombre de manches sur lesquelles le garçon s'est inscrit : cette fonction est utile lors de l'insertion d'un numéro de classe.
        Dim n As Integer = 0

        ' Example: if manches 0 to 2 have a first entry and manche 3 does not, the result is 3.
        For n = 0 To 19
            If declarations.pointageManche(0, n, declarations.nGroupe) = Nothing Then Return n
        Next n
        Return 20 'tous la classe a pris le départ de toutes les manches
    End Function

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        Beep()

    End Sub

    ''' <summary>
    ''' Removes the selected entry from the current manche and closes the gap by moving every later
    ''' position up by one.
    ''' </summary>
    Private Sub SupprimerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupprimerToolStripMenuItem.Click
        Dim numManche As Integer
        Dim HistoriqueOp As String
        Dim place, Page As Integer
        Dim DerniereLigne As String
        Dim temp As Integer
        Dim numC, i, Ocompte2, numCompte1, Fin, TempInscrit As Integer
        Dim nomCompet, Motif, action As String
        Dim rep As String

        ' An empty cell has nothing to delete, so the handler leaves before touching any state.
        If CStr(DataGridView1.CurrentCell.Value) = Nothing Then Exit Sub
        ' The cell address is kept so the same cell can be reselected after the grid is redrawn.
        Xposition = DataGridView1.CurrentCellAddress.X
        Yposition = DataGridView1.CurrentCellAddress.Y
        nomCompet = CStr(DataGridView1.CurrentCell.Value)
        declarations.beepBeep()
        temp = MsgBox(nomCompet & " " & declarations.trans("vaEtreSuppr"), MsgBoxStyle.OkCancel, "WindPointage")
        If temp = vbCancel Then
            enregistrererreurs.LogMessages(Now & " " & declarations.trans("EchecSupprChar") & " " & nomCompet & " " & declarations.trans("manche") & " " & (nManche + 1) & " " & declarations.trans("classe") & " " & declarations.listeClasses(nGroupe) & " - " & declarations.trans("SupprAnnulUtilis"))
            Exit Sub 'annulation de la procédure
        End If
        'dernière coureur de la manche concernée
        If declarations.nbPointagesSurManche(nManche, nGroupe) = 1 Then
            enregistrererreurs.SeparateurLog()
            rep = MessageBox.Show(declarations.trans("Supprimer2") & " " & nomCompet & " " & declarations.trans("vaEntrainerSupprMan") & " " & (nManche + 1) & " " & declarations.trans("classe") & " " & declarations.listeClasses(nGroupe) & vbLf & vbLf & " " & declarations.trans("VoulezVousSupprMan") & " " & (nManche + 1) & declarations.trans("?"), "WindPointage", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Select Case CInt(rep)
                Case vbNo
                    enregistrererreurs.LogMessages(Now & " " & declarations.trans("EchecSupprChar") & " " & nomCompet & " " & declarations.trans("manche") & " " & (nManche + 1) & " " & declarations.trans("classe") & " " & declarations.listeClasses(nGroupe) & " - " & declarations.trans("SupprAnnulUtilis"))
                    Exit Sub
                Case Else
                    enregistrererreurs.LogMessages(Now & " " & declarations.trans("LaSupprFeuil100Char") & " " & nomCompet & " " & declarations.trans("atPassageN") & " " & (Fin + 1) & " " & declarations.trans("classe") & " " & declarations.listeClasses(nGroupe) & " " & declarations.trans("manche") & " " & (nManche + 1) & " " & declarations.trans("entraineSupprMan"))
                    suppression.supprimerManche(nManche)
                    enregistrererreurs.SeparateurLog()
                    identitecompet.sauvegarde()
                    Close()
                    Exit Sub
            End Select
        End If
        '- réactualisation de la feuille
        'on recherche la page feuille 100 du coureur
        Select Case DataGridView1.CurrentCellAddress.X
            Case 1
                TempInscrit = DataGridView1.CurrentCellAddress.Y
            Case 4
                TempInscrit = DataGridView1.CurrentCellAddress.Y + 25
            Case 7
                TempInscrit = DataGridView1.CurrentCellAddress.Y + 50
            Case 10
                TempInscrit = DataGridView1.CurrentCellAddress.Y + 75
        End Select

        ' Absolute position in the manche. Example: row 3 of column 7 on page index 2 gives 3 + 50
        ' + 200 = 253.
        Fin = TempInscrit + 100 * numPageFeuille100
        Ocompte2 = CInt(pointageManche(Fin, nManche, nGroupe))

        '- mise à jour des classes situées après dans le classement
        For i = Fin To 3998
            pointageManche(i, nManche, nGroupe) = pointageManche(i + 1, nManche, nGroupe)
        Next i
        pointageManche(3999, nManche, nGroupe) = Nothing
        ' If the count, as nbPointagesSurManche reports it here, is an exact multiple of 100 and
        ' equals the current page index times 100, that page would be empty. The view steps back
        ' one page. Example: a count of 200 while on page index 2 moves to page index 1.
        If nbPointagesSurManche(nManche, nGroupe) Mod 100 = 0 Then
            If numPageFeuille100 = nbPointagesSurManche(nManche, nGroupe) \ 100 Then numPageFeuille100 = numPageFeuille100 - 1
        End If
        pointage.refaireleclassement()

        '- mise à jour affichage à l'écran
        afficherfeuille100(numPageFeuille100)
        DataGridView1.Item(Xposition, Yposition).Selected = True

        enregistrererreurs.LogMessages(Now & " " & declarations.trans("SupprSurFeuil100Char") & " " & nomCompet & " " & declarations.trans("estSupprAuPassageN") & " " & (Fin + 1) & " " & declarations.trans("classe") & " " & declarations.listeClasses(nGroupe) & " " & declarations.trans("manche") & " " & (nManche + 1))

        identitecompet.sauvegarde()

        HistoriqueOp = "supprime"
        action = Nothing
        numCompte1 = Fin
        Xposition = Xposition
        Yposition = Yposition
        numC = nGroupe
        numManche = nManche
        Motif = Nothing
        place = numPageFeuille100
        ' Undo record fields, in order: operation; action; absolute position; Page (left
        ' unassigned in this method); value; reason; group; manche; page; column; row.
        HistoriqueOp = HistoriqueOp & ";" & action & ";" & numCompte1 & ";" & Page & ";" & nomCompet & ";" & Motif & ";" & numC & ";" & numManche & ";" & place & ";" & Xposition & ";" & Yposition
        DerniereLigne = HistoriqueOp
        annulerF100.HistoriqueAnnulF100(DerniereLigne)
    End Sub

    Private Sub AudessusduNToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudessusduNToolStripMenuItem.Click
        inserer("audessus")
    End Sub

    Private Sub AudessousduNToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudessousduNToolStripMenuItem.Click
        inserer("audessous")
    End Sub

    ''' <summary>
    ''' Asks repeatedly for a number to insert and keeps going until the user gives an empty answer
    ''' or the manche reaches its 4000-entry capacity.
    ''' </summary>
    Sub inserer(ByVal localisation As String)
        Dim Ocompte, nomCompet, HistoriqueOp, action As String
        Dim Page, Fin As Integer
        Dim i, numCompte1, numCompte2, numC, j As Integer
        Dim temp, place As Integer
        Dim Motif As String
        Dim DerniereLigne As String
        Dim numManche As Integer

        Do
            ' At 4000 entries the last slot is occupied, and the shift below would push it out, so
            ' insertion is refused.
            If nbPointagesSurManche(nManche, nGroupe) = 4000 Then
                declarations.MessageCapacitéPointage()
                enregistrererreurs.SeparateurLog()
                Ocompte = declarations.trans("ImpossInsererNumChar") & " " & declarations.trans("LaCapaMaxWPMan") & (nManche + 1) & " " & declarations.trans("classe") & " " & declarations.listeClasses(nGroupe) & " "
                MessageBox.Show(Ocompte, "WindPointage", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                enregistrererreurs.LogMessages(Now & " " & Ocompte)
                Exit Sub
            Else
                declarations.beepBeep()
                Ocompte = InputBox(declarations.trans("QuelNumCharInser"), "WindPointage")
                If Ocompte = "" Then Exit Sub 'sortir de la procédure
                Xposition = DataGridView1.CurrentCellAddress.X
                Yposition = DataGridView1.CurrentCellAddress.Y

                ' Looks up the typed number among registration rows 1 to 250. A row qualifies only
                ' if its class (column 3) is one of the ten classes of the current group.
                For i = 1 To 250
                    If (inscrits(5, i) = UCase(Ocompte)) AndAlso (inscrits(3, i) = groupeClasses(nGroupe, 0) Or inscrits(3, i) = groupeClasses(nGroupe, 1) Or inscrits(3, i) = groupeClasses(nGroupe, 2) Or inscrits(3, i) = groupeClasses(nGroupe, 3) Or inscrits(3, i) = groupeClasses(nGroupe, 4) Or inscrits(3, i) = groupeClasses(nGroupe, 5) Or inscrits(3, i) = groupeClasses(nGroupe, 6) Or inscrits(3, i) = groupeClasses(nGroupe, 7) Or inscrits(3, i) = groupeClasses(nGroupe, 8) Or inscrits(3, i) = groupeClasses(nGroupe, 9)) Then Exit For
                Next i
                ' When no row matches, the For loop ends with i = 251. The user is warned and the
                ' loop asks again.
                If i = 251 Then
                    declarations.beepBeep()
                    temp = MsgBox("  " & UCase(Ocompte) & " " & declarations.trans("pasInscrCetteCla"))
                Else

                    Select Case DataGridView1.CurrentCellAddress.X
                        Case 1
                            Fin = DataGridView1.CurrentCellAddress.Y
                        Case 4
                            Fin = DataGridView1.CurrentCellAddress.Y + 25
                        Case 7
                            Fin = DataGridView1.CurrentCellAddress.Y + 50
                        Case 10
                            Fin = DataGridView1.CurrentCellAddress.Y + 75
                    End Select

                    ' "audessus" puts the new entry at the selected position, pushing the selected
                    ' entry down; "audessous" puts it one position after.
                    Select Case localisation
                        Case "audessus"
                            Page = Fin + 100 * numPageFeuille100
                        Case "audessous"
                            Page = Fin + 100 * numPageFeuille100 + 1
                    End Select

                    '  mise à jour des classes situées après dans le classement
                    For j = 3999 To Page + 1 Step -1
                        pointageManche(j, nManche, nGroupe) = pointageManche(j - 1, nManche, nGroupe)
                    Next j

                    ' Stores the registration row index as text, not the typed number.
                    pointageManche(j, nManche, nGroupe) = CStr(i)
                    pointage.refaireleclassement()

                    ' The selection follows the inserted entry one cell down. It wraps to the top
                    ' of the next column block after row 24, and to the first block of the next
                    ' page after column 10. Example: column 10, row 24 becomes column 1, row 0 of
                    ' the next page.
                    If localisation = "audessous" Then
                        Yposition = Yposition + 1
                        If Yposition = 25 Then
                            Yposition = 0
                            Xposition = Xposition + 3
                            If Xposition = 13 Then
                                numPageFeuille100 = numPageFeuille100 + 1
                                Xposition = 1
                            End If
                        End If
                    End If
                    afficherfeuille100(numPageFeuille100)
                    DataGridView1.Item(Xposition, Yposition).Selected = True

                    ' Page + 1 gives the 1-based passage number shown in the log.
                    enregistrererreurs.LogMessages(Now & " " & declarations.trans("InserFeuil100") & " " & UCase(Ocompte) & " " & declarations.trans("estInserePassN") & " " & (Page + 1) & " " & declarations.trans("classe") & " " & declarations.listeClasses(nGroupe) & " " & declarations.trans("manche") & " " & (nManche + 1))
                    identitecompet.sauvegarde()

                    HistoriqueOp = "insère"
                    action = Nothing
                    numCompte2 = Page
                    nomCompet = inscrits(5, i)
                    Motif = Nothing
                    numC = nGroupe
                    numManche = nManche
                    place = numPageFeuille100
                    ' Undo record with the same field layout as in deletion; the inserted absolute
                    ' position goes in the third field.
                    HistoriqueOp = HistoriqueOp & ";" & action & ";" & numCompte2 & ";" & numCompte1 & ";" & nomCompet & ";" & Motif & ";" & numC & ";" & numManche & ";" & place & ";" & Xposition & ";" & Yposition
                    DerniereLigne = HistoriqueOp
                    annulerF100.HistoriqueAnnulF100(DerniereLigne)
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Adds the current cell's value to the search list, which keeps growing across searches, then
    ''' recolours matches and redraws the current page.
    ''' </summary>
    Private Sub ChercherToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChercherToolStripMenuItem.Click
        ' >>> recherche et surlignage du premier nom sélectionné dans la feuille 100
        VoilesRecherchées.Add(CStr(DataGridView1.CurrentCell.Value))
        RechercheVoile()
        afficherfeuille100(numPageFeuille100)
    End Sub

End Class
