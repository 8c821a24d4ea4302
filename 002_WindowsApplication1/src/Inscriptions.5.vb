' Event handlers for the registration form's menus and toolbar. They draw lots by class, save,
' print and close the form, import and export the list of entrants, and open a search-and-replace
' dialog on a chosen column. They also remove rows flagged as not registered. Every list import
' first checks that no class has scoring recorded in the shared pointageManche array, so that
' entries are not replaced after racing has begun. Removing a row shifts the shared inscrits array
' up by one and renumbers the row references held in pointageManche, then saves. Option Compare
' Text makes the =, > and Like string tests below case-insensitive.
Option Compare Text
Imports System.Globalization.CultureInfo
Partial Public Class Inscriptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With one class there is nothing to group, so the single class becomes the first group and
    ''' the draw runs at once. With several classes, the groups must already be set in
    ''' groupeClasses.
    ''' </summary>
    Private Sub TirerAuSortToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TirerAuSortToolStripMenuItem.Click
        Dim reponse As Integer
        Call recenserLesClasses()
        If nombreClasses = 1 Then
            groupeClasses(0, 0) = listClasses(0)
            Call tirageausort.TirageAuSort()
            Call regenereDatagridView1()
            Exit Sub
        End If
        ' Comparing a String to Nothing is also true for an empty string, so an unset or blanked
        ' first group both count as "no groups validated".
        If groupeClasses(0, 0) = Nothing Then
            beepBeep()
            reponse = MessageBox.Show(" " & trans("IlFautValidGrouClaTirer") & trans("!") & " " & vbCr & vbCr & " " & trans("VoulezVousMenuGrou") & trans("!"), "WindPointage - " & trans("TirageSort"), _
                                              MessageBoxButtons.OKCancel, _
                                              MessageBoxIcon.Exclamation)
            ' Cancel stops here. On OK, this form is hidden and the class grouping dialog is shown
            ' modally; the draw is not run in this call, so the menu must be chosen again
            ' afterwards.
            If reponse = CInt(DialogResult.Cancel) Then Exit Sub
            Me.Visible = False
            ' Lets the hide be processed before the modal dialog takes over the message loop.
            Application.DoEvents()
            classes.ShowDialog()
            Me.Visible = True
        Else
            Call tirageausort.TirageAuSort()
            Call regenereDatagridView1()
        End If
    End Sub


    Private Sub TSBenregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBenregistrer.Click
        ' The button stays hidden until the save returns and is then shown again.
        TSBenregistrer.Visible = False
        Call identitecompet.SauvegardeSurDemande()
        TSBenregistrer.Visible = True
    End Sub

    Private Sub TSBimprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBimprimer.Click
        Call impressionslistes.impression()
    End Sub

    Private Sub TSMretour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMretour.Click
        Me.Close()
    End Sub


    Private Sub InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem.Click
        Dim nbcl, i, reponse As Integer
        Dim nomdufichier As String

        ' Counts the defined classes: the loop stops at the first empty group name, so nbcl is the
        ' number of filled slots, or 10 when all ten are filled.
        For nbcl = 0 To 9 'Classes'
            If groupeClasses(nbcl, 0) = "" Then Exit For
        Next
        ' Looks for a class whose scoring has started. For example, if nbcl = 3 and
        ' pointageManche(0, 0, 1) = "5", the loop exits with i = 1. That is below 3, so the import
        ' is refused.
        For i = 0 To nbcl - 1
            If pointageManche(0, 0, i) > "" Then Exit For
        Next
        If i < nbcl Then
            MsgBox(trans("ImpossImportCarManCou") & " " & trans("VousPouvezExporter"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        OpenFileDialog4.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
        reponse = CInt(OpenFileDialog4.ShowDialog())
        ' 2 is the numeric value of DialogResult.Cancel.
        If reponse = (2) Then Exit Sub
        ' FilterIndex is 1-based. The first filter entry passes 9 to importerTXT and the second
        ' passes 59. Any other index imports nothing.
        Select Case OpenFileDialog4.FilterIndex
            Case 1
                LogMessages(Now & " " & trans("ImportListInscrTxt"))
                nomdufichier = OpenFileDialog4.FileName
                Call importerTXT(9, nomdufichier)
            Case 2
                LogMessages(Now & " " & trans("ImportListInscrCsv"))
                nomdufichier = OpenFileDialog4.FileName
                Call importerTXT(59, nomdufichier)
        End Select
    End Sub

    Private Sub InscritsParCollerDe6ColonesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InscritsParCollerDe6ColonesToolStripMenuItem.Click
        Dim nbcl, i As Integer
        For nbcl = 0 To 9 'Classes'
            If groupeClasses(nbcl, 0) = "" Then Exit For
        Next
        For i = 0 To nbcl - 1
            If pointageManche(0, 0, i) > "" Then Exit For
        Next
        If i < nbcl Then
            MsgBox(trans("ImpossImportCarManCou") & " " & trans("VousPouvezExporter"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' The wait cursor and progress bar are turned on before the paste import. This handler
        ' does not hide them again.
        Call curseurstop()
        ProgressBar1.Visible = True
        LogMessages(Now & " " & trans("ImportListInscrCollage"))
        Call coller6col()
    End Sub

    Private Sub InscritsDepuisExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InscritsDepuisExcelToolStripMenuItem.Click
        Dim nbcl, i, reponse As Integer

        For nbcl = 0 To 9 'Classes'
            If groupeClasses(nbcl, 0) = "" Then Exit For
        Next
        For i = 0 To nbcl - 1
            If pointageManche(0, 0, i) > "" Then Exit For
        Next
        If i < nbcl Then
            MsgBox(trans("ImpossImportCarManCou") & " " & trans("VousPouvezExporter"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        OpenFileDialog1.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
        ' Clearing FileName keeps the dialog from proposing the previously chosen file.
        OpenFileDialog1.FileName = ""
        reponse = CInt(OpenFileDialog1.ShowDialog())    'ouverture du fichier à importer
        If reponse = CInt(DialogResult.Cancel) Then Exit Sub

        LogMessages(Now & " " & trans("ImportListInscrExcel"))
        Call ImporterFichierExcelBytescout(OpenFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' Same guard and importer as the Excel entry, but it goes through OpenFileDialog5 and writes a
    ''' different log message.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Dim nbcl, i, reponse As Integer

        For nbcl = 0 To 9 'Classes'
            If groupeClasses(nbcl, 0) = "" Then Exit For
        Next
        For i = 0 To nbcl - 1
            If pointageManche(0, 0, i) > "" Then Exit For
        Next
        If i < nbcl Then
            MsgBox(trans("ImpossImportCarManCou") & " " & trans("VousPouvezExporter"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        OpenFileDialog5.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
        OpenFileDialog5.FileName = ""
        reponse = CInt(OpenFileDialog5.ShowDialog())    'ouverture du fichier à importer
        If reponse = CInt(DialogResult.Cancel) Then Exit Sub


        LogMessages(Now & " " & trans("ImportListInscrOOo"))
        Call ImporterFichierExcelBytescout(OpenFileDialog5.FileName)
    End Sub

    ''' <summary>
    ''' Unlike the list imports, a full competition import runs without the scoring guard. The
    ''' progress bar and the two labels are hidden once it returns.
    ''' </summary>
    Private Sub CompétitionComplèteDepuisExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompétitionComplèteDepuisExcelToolStripMenuItem.Click
        ProgressBar1.Visible = True

        LogMessages(Now & " " & trans("ImportCompetExcel"))

        Call importerclassementwp.importerwp()

        ProgressBar1.Visible = False
        Label2.Visible = False
        Label3.Visible = False
    End Sub

    Private Sub ListeDinscritsDunFichierCompétitionWindPointageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeDinscritsDunFichierCompétitionWindPointageToolStripMenuItem.Click
        Dim nbcl, i As Integer
        For nbcl = 0 To 9 'Classes'
            If groupeClasses(nbcl, 0) = "" Then Exit For
        Next
        For i = 0 To nbcl - 1
            If pointageManche(0, 0, i) > "" Then Exit For
        Next
        If i < nbcl Then
            MsgBox(trans("ImpossImportCarManCou") & " " & trans("VousPouvezExporter"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ProgressBar1.Visible = True

        LogMessages(Now & " " & trans("ImportListInscrWP"))
        ' Loads only the entrant list from a competition file. importFin is called afterwards to
        ' finish the import.
        Call serialisation.chargerlisteinscritseule()
        Call importFin()
    End Sub

    Private Sub VersExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersExcelToolStripMenuItem.Click
        ' The proposed name is the current file name followed by the translated "entry list"
        ' suffix. The save dialog used belongs to the resultats form.
        Dim nomfichier As String = NomFichierSeul & " " & trans("ListInscr")
        resultats.SaveFileDialog2.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
        resultats.SaveFileDialog2.FileName = nomfichier
        Dim reponse As DialogResult = resultats.SaveFileDialog2.ShowDialog()    'fichier de sortie
        If reponse = DialogResult.Cancel Then Exit Sub
        Call ExporterListeXLSscout(resultats.SaveFileDialog2.FileName)
    End Sub

    Private Sub VersFichierTXTséparateurTabulationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersFichierTXTséparateurTabulationToolStripMenuItem.Click
        Dim nomtxt As String
        Dim reponse As Integer

        nomtxt = NomFichierSeul & " " & trans("ListInscr")
        SaveFileDialog3.FileName = nomtxt
        SaveFileDialog3.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
        reponse = CInt(SaveFileDialog3.ShowDialog())
        If reponse = (2) Then Exit Sub
        ' As with the text import, filter 1 sends 9 and filter 2 sends 59 to ExporterTXT, so the
        ' same routine writes both formats.
        Select Case SaveFileDialog3.FilterIndex
            Case 1
                SaveFileDialog3.DefaultExt = "txt"
                nomtxt = SaveFileDialog3.FileName
                Call ExporterTXT(9, nomtxt)
            Case 2
                SaveFileDialog3.DefaultExt = "csv"
                nomtxt = SaveFileDialog3.FileName
                Call ExporterTXT(59, nomtxt)
        End Select
    End Sub

    Private Sub CopierToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopierToolStripMenuItem.Click
        copierListe()
    End Sub

    ''' <summary>
    ''' Identical to the Excel export except that it uses the second save dialog of resultats. Both
    ''' end in ExporterListeXLSscout.
    ''' </summary>
    Private Sub VersFichierOpenOfficeCalcToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersFichierOpenOfficeCalcToolStripMenuItem.Click
        Dim nomfichier As String = NomFichierSeul & " " & trans("ListInscr")
        resultats.SaveFileDialog3.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
        resultats.SaveFileDialog3.FileName = nomfichier
        Dim reponse As DialogResult = resultats.SaveFileDialog3.ShowDialog()    'fichier de sortie
        If reponse = DialogResult.Cancel Then Exit Sub
        Call ExporterListeXLSscout(resultats.SaveFileDialog3.FileName)
    End Sub

    Private Sub ImportDirectHtmToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        collerhtml()
    End Sub


    Private Sub ColonneClubsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColonneClubsToolStripMenuItem.Click
        ' The argument picks the column the replace dialog lists: 6 here for clubs, 3 and 4 below
        ' for classes and categories.
        DialogRechercherRemplacer.RemplirListe(6)
        DialogRechercherRemplacer.ShowDialog()
    End Sub

    Private Sub ColonneClassesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColonneClassesToolStripMenuItem.Click
        DialogRechercherRemplacer.RemplirListe(3)
        DialogRechercherRemplacer.ShowDialog()
    End Sub

    Private Sub ColonneCatégoriesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColonneCatégoriesToolStripMenuItem.Click
        DialogRechercherRemplacer.RemplirListe(4)
        DialogRechercherRemplacer.ShowDialog()
    End Sub

    ''' <summary>
    ''' Scans rows 250 down to 1; row 0 is never tested. Going downward matters because each removal
    ''' shifts the later rows up. Those rows have already been visited, so no row is skipped.
    ''' Columns 1, 2, 4 and 6 must all match the translated marker. The marker is used as a Like
    ''' pattern, and matching ignores case under Option Compare Text.
    ''' </summary>
    Public Sub RetirerLesNonInscrits()
        Dim i As Integer
        For i = 250 To 1 Step -1
            If inscrits(1, i) Like trans("NONINSCRIT") And inscrits(2, i) Like trans("NonInscrit") And _
             inscrits(4, i) Like trans("NonInscrit") And inscrits(6, i) Like trans("NonInscrit") Then
                Call Desinscrire(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A row that any started scoring slot still refers to is kept. The method exits at the first
    ''' match and nothing is changed.
    ''' </summary>
    Private Sub Desinscrire(RefChar As Integer)
        Dim i, c, k, t, m, o, n As Integer
        For k = 0 To pointageManche.GetUpperBound(1)
            For t = 0 To pointageManche.GetUpperBound(2)
                If pointageManche(0, k, t) <> Nothing Then
                    For m = 0 To pointageManche.GetUpperBound(0)
                        If CInt(pointageManche(m, k, t)) = RefChar Then Exit Sub
                    Next
                End If
            Next
        Next
        ' Column 5 is read for the log before the rows are shifted.
        LogMessages(Now & " " & trans("LeCharNonInscr") & " " & inscrits(5, RefChar) & " " & trans("estRetireAutoListInscr"))
        ' Copies each later row one place up, columns 1 and above only. In the same pass,
        ' references in pointageManche are renumbered. Because o rises, a value already lowered to
        ' o - 1 cannot match a later o. For example, with RefChar = 5, a reference to 7 becomes 6
        ' once and is not touched again.
        For o = RefChar To UBound(inscrits, 2) - 1
            For n = 1 To UBound(inscrits, 1)
                inscrits(n, o) = inscrits(n, o + 1)
            Next
            For c = 0 To 19
                For i = 0 To 9
                    If pointageManche(0, c, i) <> Nothing Then
                        For m = 0 To 3999
                            If CInt(pointageManche(m, c, i)) = (o) Then
                                pointageManche(m, c, i) = CInt(o - 1)
                            End If
                        Next
                    End If
                Next
            Next
        Next
        Application.DoEvents()
        ' The last row now duplicates the one above it, so every column of it, including column 0,
        ' is cleared.
        For i = 0 To UBound(inscrits, 1)
            inscrits(i, UBound(inscrits, 2)) = Nothing
        Next
        ' The shortened list and renumbered scoring are saved at once after each removal.
        Call identitecompet.sauvegarde()
        Application.DoEvents()
    End Sub

    Private Sub AnnulerDernièreOpérationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnulerDernièreOpérationToolStripMenuItem.Click
        Call annulerInscriptions.AnnulationInscriptions()
    End Sub


    Private Sub AnnulationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnulationToolStripMenuItem.Click
        Call annulerInscriptions.ComposerMessageAnnulationInscrits()
    End Sub

    Private Sub TravailSurLaLettreDeNationalitéToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TravailSurLaLettreDeNationalitéToolStripMenuItem.Click
        Call AuditerLesVoiles()
    End Sub

    Private Sub AuditerLesVoiles()
        ' The array is sized to the row bound. Index 0 is never filled, so it stays Nothing.
        Dim lettreNation(inscrits.GetUpperBound(1)) As String
        Dim i As Integer
        For i = 1 To inscrits.GetUpperBound(1)
            lettreNation(i) = inscrits(5, i)
        Next
        ' The sort uses the default string comparer, not Option Compare. The Nothing entry sorts
        ' first, and after the reverse the codes run in descending order with Nothing last.
        Array.Sort(lettreNation)
        Array.Reverse(lettreNation)
    End Sub


End Class
