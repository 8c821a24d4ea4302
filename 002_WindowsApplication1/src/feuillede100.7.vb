' Implements the commands of a form that shows the passes of one manche in pages of 100. The
' commands are disqualifying a sail for one manche or for every manche, appending a sail to the
' manche, saving a manche to a text file, moving between pages and managing the sail search list.
' All of them work on the shared pointageManche array, indexed by pass, manche and class, together
' with the current nManche, nGroupe and numPageFeuille100. A disqualification first checks that it
' would not empty a manche, then asks for two confirmations, logs, removes the passes with an undo
' record for each, reclassifies, redraws and saves. Option Compare Text makes every string "=" in
' these files case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Text

Partial Public Class feuillede100
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Disqualifies the sail in the selected grid cell for the current manche and class only.
    ''' </summary>
    Private Sub CeCharPourCetteMancheToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CeCharPourCetteMancheToolStripMenuItem.Click


        ' Under Option Compare Text a null cell value becomes an empty string, so both empty and
        ' null cells leave without any change.
        If CStr(DataGridView1.CurrentCell.Value) = Nothing Then
            Exit Sub
        End If

        Dim NVoileDisq As String
        Dim Réponse, SupprNonInscrit, NumVoile, smj As Integer

        NVoileDisq = DataGridView1.CurrentCell.Value

        NumVoile = VoileVersReference(NVoileDisq, nGroupe)
        beepBeep()


        ' When the loop runs to the end without Exit For, smj ends at the pass count. This happens
        ' only when every pass in the manche has the same reference as the first one. For example,
        ' passes [7,7,7] leave smj = 3 = count, while [7,4,7] exit early with smj = 1.
        For smj = 1 To nbPointagesSurManche(nManche, nGroupe) - 1
            If pointageManche(0, nManche, nGroupe) <> pointageManche(smj, nManche, nGroupe) Then
                Exit For
            End If
        Next smj

        ' A manche whose passes all belong to one sail is refused here, because removing them
        ' would empty the manche. The user is sent to the menu that deletes manches instead.
        If smj = nbPointagesSurManche(nManche, nGroupe) Then
            SeparateurLog()
            MessageBox.Show(trans("DisqCharN") & " " & NVoileDisq & " " & trans("revientSupprMan") & " " & nManche + 1 & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("CarCharUniquePointe") & vbLf & vbLf & trans("CetteOpMenuSupprMan"), "WindPointage", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            LogMessages(Now & " " & trans("DisqCharN") & " " & NVoileDisq & " " & trans("revientSupprMan") & " " & nManche + 1 & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("CarCharUniquePointe"))
            Exit Sub
        End If

        ' MessageBox returns a DialogResult, which is compared with MsgBoxResult values. Their
        ' numbers match (Cancel = 2, No = 7), and Option Strict Off allows the mixed comparison.
        Réponse = (MessageBox.Show(NVoileDisq & " " & trans("vaEtreDisqManN") & " " & nManche + 1 & trans("!") & " ", "WindPointage", MessageBoxButtons.OKCancel, MessageBoxIcon.Information))
        If Réponse = MsgBoxResult.Cancel Then
            LogMessages(Now & " " & trans("LaDisqualCharN") & " " & NVoileDisq & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("estAnnulUtilis"))
            Exit Sub
        End If

        SupprNonInscrit = MessageBox.Show(trans("LaDisqualCharN") & " " & NVoileDisq & " " & trans("vaLeRetirerFeuil100LaMan") & " " & vbLf & trans("LeScoCharN") & " " & NVoileDisq & " " & trans("seraEgalNbInscr+1") & " " & CompteInscritsUneClasse(nGroupe) + 1 & " " & trans("pourCetteMan") & " " & vbLf & vbLf & trans("LesRefPtgeSupprNotees") & vbLf & vbLf & trans("VoulezVousCont"), "WindPointage", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        If SupprNonInscrit = MsgBoxResult.No Then
            LogMessages(Now & " " & trans("LaDisqualCharN") & " " & NVoileDisq & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("estAnnulUtilis"))
            Exit Sub
        End If


        SeparateurLog()
        LogMessages(Now & " " & trans("DisqnCharN") & " " & NVoileDisq & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("manche") & " " & nManche + 1)

        ' Removal, undo history, reclassification and redraw all happen inside DisqUneManche. The
        ' log lines above and below bracket its per-pass entries.
        DisqUneManche(NVoileDisq, nManche, nGroupe, "pourlamanche")

        SeparateurLog()


        ' Saves the competition only after the passes have been removed, so a cancelled or refused
        ' disqualification saves nothing.
        identitecompet.sauvegarde()

    End Sub

    ''' <summary>
    ''' Disqualifies the selected sail in every manche of the current class.
    ''' </summary>
    Private Sub CeCharPourToutesLesManchesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CeCharPourTouteLesManchesToolStripMenuItem.Click

        If CStr(DataGridView1.CurrentCell.Value) = Nothing Then
            Exit Sub
        End If

        Dim j As Integer

        Dim NVoileDisq As String
        Dim Réponse, SupprNonInscrit, smj As Integer

        NVoileDisq = DataGridView1.CurrentCell.Value
        beepBeep()


        ' Every manche is checked before anything is changed, so a single blocking manche leaves
        ' all of them untouched.
        For j = 0 To CompteManches(nGroupe) - 1
            For smj = 1 To nbPointagesSurManche(j, nGroupe) - 1
                If pointageManche(0, j, nGroupe) <> pointageManche(smj, j, nGroupe) Then
                    Exit For
                End If
            Next smj
            ' Unlike the single-manche command, a manche blocks here only when all its passes
            ' belong to the sail being disqualified.
            If smj = nbPointagesSurManche(j, nGroupe) And CInt(pointageManche(0, j, nGroupe)) = VoileVersReference(NVoileDisq, nGroupe) Then
                SeparateurLog()
                MessageBox.Show(trans("DisqCharN") & " " & NVoileDisq & " " & trans("revientSupprMan") & " " & j + 1 & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("CarCharUniquePointe") & vbLf & vbLf & trans("CetteOpMenuSupprMan"), "WindPointage", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                LogMessages(Now & " " & trans("DisqCharN") & " " & NVoileDisq & " " & trans("revientSupprMan") & " " & j + 1 & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("CarCharUniquePointe"))
                Exit Sub
            End If
        Next j

        Réponse = (MessageBox.Show(NVoileDisq & " " & trans("vaEtreDisqTtesMan"), "WindPointage", MessageBoxButtons.OKCancel, MessageBoxIcon.Information))
        If Réponse = MsgBoxResult.Cancel Then
            LogMessages(Now & " " & trans("LaDisqualCharN") & " " & NVoileDisq & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("estAnnulUtilis"))
            Exit Sub
        End If
        SupprNonInscrit = MessageBox.Show(trans("LaDisqualCharN") & " " & NVoileDisq & " " & trans("vaLeRetirerFeuil100ChMan") & vbLf & trans("LeScoCharN") & " " & NVoileDisq & " " & trans("seraEgalNbInscr+1") & " " & CompteInscritsUneClasse(nGroupe) + 1 & " " & trans("pourCetteCou") & vbLf & vbLf & trans("LesRefPtgeSupprNotees") & vbLf & vbLf & trans("VoulezVousCont"), "WindPointage", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        If SupprNonInscrit = MsgBoxResult.No Then
            LogMessages(Now & " " & trans("LaDisqualCharN") & " " & NVoileDisq & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("estAnnulUtilis"))
            Exit Sub
        End If

        SeparateurLog()
        LogMessages(Now & " " & trans("DisqnCharN") & " " & NVoileDisq & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("pourTtesManCourues"))

        ' Each call passes "pourlacourse", so reclassification and redraw run once, on the last
        ' manche, instead of once per manche.
        For j = 0 To CompteManches(nGroupe) - 1
            DisqUneManche(NVoileDisq, j, nGroupe, "pourlacourse")
        Next j

        SeparateurLog()

        identitecompet.sauvegarde()

    End Sub
    ''' <summary>
    ''' Removes every pass of VoileDSQ from one manche and records each removal for undo. It then
    ''' refreshes the display according to portée.
    ''' </summary>
    Private Sub DisqUneManche(ByVal VoileDSQ As String, ByVal MancheDSQ As Integer, ByVal ClasseDSQ As Integer, ByVal portée As String)

        Dim i, j, p, NumVoile, nbOperations As Integer
        Dim _Opération As String

        NumVoile = VoileVersReference(VoileDSQ, ClasseDSQ)

        Try
            p = nbPointagesSurManche(MancheDSQ, ClasseDSQ)
            ' Walking from the last pass to the first means that shifting later entries down never
            ' skips a pass still to be checked. For example, with NumVoile = 3, [3,5,3,8] becomes
            ' [3,5,8,_] at i = 2 and [5,8,_,_] at i = 0, with nbOperations = 2.
            For i = p - 1 To 0 Step -1
                If CInt(pointageManche(i, MancheDSQ, ClasseDSQ)) = NumVoile Then 'supprimer le pointage de l'équipier disqualifié
                    ' Closes the gap by moving each later entry down one slot. The slot at p - 1
                    ' is then cleared, and an already-cleared slot moves down harmlessly on later
                    ' removals.
                    For j = i To p - 2
                        pointageManche(j, MancheDSQ, ClasseDSQ) = pointageManche(j + 1, MancheDSQ, ClasseDSQ)
                    Next j
                    pointageManche(p - 1, MancheDSQ, ClasseDSQ) = Nothing
                    nbOperations += 1

                    'historique pour annulation éventuelle

                    LogEnRetrait(VoileDSQ & " " & trans("estSupprPassN") & " " & i + 1 & " " & trans("manche") & " " & MancheDSQ + 1 & " " & trans("classe") & " " & listeClasses(ClasseDSQ))

                    ' The undo record has eleven semicolon-separated fields: operation, scope, the
                    ' pass index before removal, a running removal count, sail, an empty field,
                    ' class, manche, page and the selected cell's X and Y. HistoImport writes the
                    ' same layout.
                    _Opération = "disqualifie;" & portée & ";" & i & ";" & nbOperations & ";" & VoileDSQ & ";" & Nothing & ";" & ClasseDSQ & ";" & MancheDSQ & ";" & numPageFeuille100 & ";" & Xposition & ";" & Yposition
                    annulerF100.HistoriqueAnnulF100(_Opération)

                End If
            Next i

        Catch ex As Exception
            ' An exception stops further removals, but control still reaches the refresh below.
            LogMessages(trans("ErreurDisq") & " " & ex.Message)
        End Try
        Select Case portée
            Case "pourlacourse"
                ' With "pourlacourse" the refresh runs only for the last manche index, which is
                ' the final call of the loop in the all-manches command.
                If MancheDSQ = CompteManches(nGroupe) - 1 Then
                    pointage.refaireleclassement()
                    afficherfeuille100(numPageFeuille100)
                    DataGridView1.Item(Xposition, Yposition).Selected = True
                End If
            Case "pourlamanche"
                pointage.refaireleclassement()
                afficherfeuille100(numPageFeuille100)
                ' Reselects the cell saved in Xposition and Yposition after the grid has been
                ' redrawn.
                DataGridView1.Item(Xposition, Yposition).Selected = True
        End Select
    End Sub
    ''' <summary>
    ''' Appends a sail at the next free pass slot of the current manche. An unregistered sail is
    ''' appended only after the user agrees, and it is first passed to noninscrit.
    ''' </summary>
    Private Sub InscrireALaFinF100(ByVal NumVoile As String, ByVal DebutInsertion As Integer)

        Dim SupprNonInscrit As Integer

        If ControleInscription(NumVoile) Then
            ' nbPointagesSurManche is read as the next free index before the write and read again
            ' for the history index after it.
            pointageManche(nbPointagesSurManche(nManche, nGroupe), nManche, nGroupe) = VoileVersReference(NumVoile, nGroupe)
            HistoImport(NumVoile, nbPointagesSurManche(nManche, nGroupe) - 1, DebutInsertion, "ajoute", "importliste")
        Else
            Beep()
            SupprNonInscrit = MessageBox.Show(NumVoile & " " & trans("pasInscrCetteCla") & " " & trans("Faut-ilLePointer"), " WindPointage", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            LogEnRetrait(NumVoile & " " & trans("pasInscrCetteCla") & " " & trans("Faut-ilLePointer"))
            If SupprNonInscrit = MsgBoxResult.Yes Then
                LogEnRetrait(trans("RepOui"))
                noninscrit(NumVoile)
                ' The "inscrit" history entry is written before the pass, so the undo log records
                ' the registration ahead of the append.
                HistoImport(NumVoile, nbPointagesSurManche(nManche, nGroupe) - 1, DebutInsertion, "ajoute", "inscrit")
                pointageManche(nbPointagesSurManche(nManche, nGroupe), nManche, nGroupe) = VoileVersReference(NumVoile, nGroupe)
                HistoImport(NumVoile, nbPointagesSurManche(nManche, nGroupe) - 1, DebutInsertion, "ajoute", "importliste")
            Else
                LogEnRetrait(trans("RepNon"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when some registered row has this sail number in column 5 and a class in column
    ''' 3 that belongs to the current group.
    ''' </summary>
    Private Function ControleInscription(ByVal NumVoile As String) As Boolean
        Dim j, k As Integer

        ' Rows 1 to 250 are scanned and row 0 is never read. A row whose sail matches but whose
        ' class does not lets the scan go on to later rows.
        For j = 1 To 250
            If inscrits(5, j) = NumVoile Then
                For k = 0 To 9
                    ' Each group lists up to 10 classes, in columns 0 to 9 of groupeClasses.
                    If inscrits(3, j) = groupeClasses(nGroupe, k) Then
                        Return True
                    End If
                Next k
            End If
        Next j
        Return False
    End Function

    Private Sub SauverManche()
        Dim NbManches, Reponse As Integer
        Dim NomFichierManche As String = Nothing
        Dim NomCourtManche As String
        Dim IndiceFichier As Integer = 0

        ' Looks for the first unused name SaveM<manche>Cl<first class>(n).txt in the WP-data
        ' folder under My Documents. For example, if (0) and (1) exist, the loop stops at (2).
        For NbManches = 1 To 998
            NomCourtManche = "SaveM" & nManche + 1 & "Cl" & groupeClasses(nGroupe, 0) & "(" & IndiceFichier & ")" & ".txt"
            NomFichierManche = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\" & NomCourtManche).ToString
            If Not System.IO.File.Exists(NomFichierManche) Then Exit For

            ' If every name up to (997) exists, the loop ends with the last name tried still in
            ' NomFichierManche.
            IndiceFichier = NbManches
        Next NbManches

        Reponse = MessageBox.Show(trans("LaManN") & " " & nManche + 1 & " " & trans("vaEtreRemplManImport") & vbCr & vbCr & trans("AvantRemplManN") & " " & nManche + 1 & " " & trans("estSauvListFicNom") & vbCr & vbCr & NomFichierManche, "WindPointage", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
        If Reponse = MsgBoxResult.Cancel Then
            LogEnRetrait(trans("EnrTxtManAnnul"))
            Exit Sub
        End If

        Dim strpath As System.IO.StreamWriter
        Dim NumBateau As String
        Dim i As Integer

        Try
            ' Append = False overwrites the file. Encoding.Default writes in the system's ANSI
            ' code page.
            strpath = New System.IO.StreamWriter(NomFichierManche, False, System.Text.Encoding.Default)
            For i = 0 To nbPointagesSurManche(nManche, nGroupe) - 1
                ' Each pass stores a registration row number, which is turned back into a sail
                ' number through column 5, giving one sail per line in pass order.
                NumBateau = inscrits(5, CInt(pointageManche(i, nManche, nGroupe)))
                strpath.WriteLine(NumBateau)
            Next i
            strpath.Close()
            LogEnRetrait(trans("LaListManN") & " " & nManche + 1 & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("estSauvFic") & " " & NomFichierManche & " " & trans("avantExport"))
        Catch ex As Exception
            MsgBox(trans("PbExport") & " " & ex.Message, MsgBoxStyle.Critical)
            listedeserreurs(ex.Message, trans("ExportMan"))
        End Try
    End Sub
    ''' <summary>
    ''' Records an import step in the undo history, using the current class, manche, page and cell.
    ''' </summary>
    Private Sub HistoImport(ByVal Voile As String, ByVal IndicePassage As Integer, ByVal DebutInsertion As Integer, ByVal Opér As String, ByVal SousOpér As String)
        Dim _Opération As String

        _Opération = Opér & ";" & SousOpér & ";" & IndicePassage & ";" & DebutInsertion & ";" & Voile & ";" & Nothing & ";" & nGroupe & ";" & nManche & ";" & numPageFeuille100 & ";" & Xposition & ";" & Yposition
        annulerF100.HistoriqueAnnulF100(_Opération)
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Integer division gives the 0-based page that holds the last pass. For example, 250
        ' passes give 249 \ 100 = 2, 100 passes give 0, and with no passes -1 \ 100 truncates to
        ' 0.
        numPageFeuille100 = (nbPointagesSurManche(nManche, nGroupe) - 1) \ 100
        afficherfeuille100(numPageFeuille100)
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        numPageFeuille100 = 0
        afficherfeuille100(0)
    End Sub


    ''' <summary>
    ''' Clears every searched sail at once, then redraws the current page so any highlighting is
    ''' removed.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        VoilesRecherchées.Clear()
        afficherfeuille100(numPageFeuille100)
    End Sub


    ''' <summary>
    ''' Only one of the two search items is shown: "stop searching" if the clicked sail is already
    ''' searched, and "search" otherwise. Visible and Enabled are always set together.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        If VoilesRecherchées.Contains(CStr(DataGridView1.CurrentCell.Value)) Then
            StopperLaRechercheToolStripMenuItem.Visible = True
            StopperLaRechercheToolStripMenuItem.Enabled = True
            ChercherToolStripMenuItem.Visible = False
            ChercherToolStripMenuItem.Enabled = False
        Else
            StopperLaRechercheToolStripMenuItem.Visible = False
            StopperLaRechercheToolStripMenuItem.Enabled = False
            ChercherToolStripMenuItem.Visible = True
            ChercherToolStripMenuItem.Enabled = True
        End If
    End Sub

    Private Sub StopperLaRechercheToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopperLaRechercheToolStripMenuItem.Click
        VoilesRecherchées.Remove(CStr(DataGridView1.CurrentCell.Value))
        ContextMenuStrip1.Close()
        ' The search is refreshed before the page is redrawn, so the redraw uses the reduced
        ' search list.
        RechercheVoile()
        afficherfeuille100(numPageFeuille100)
    End Sub

End Class
