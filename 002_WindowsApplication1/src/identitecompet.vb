Option Compare Text
Public Class identitecompet
    ' Nomme, ouvre et enregistre la compétition (fichier .wpf dans Documents\WP-data).
    ' sauvegarde() travaille sur les variables globales, que la fenêtre ait été affichée ou non.

    Private Function dossierWP() As String
        Return My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\"
    End Function

    Private Sub identitecompet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = trans("FichierCompet") & " - WindPointage"
        Label1.Text = trans("NomCompet")
        Label2.Text = trans("Titre")
        Label3.Text = trans("Ville")
        Label4.Text = trans("Club")
        Label5.Text = trans("DateDebut")
        Label6.Text = trans("DateFin")
        ButtonNouveau.Text = trans("NouvCompet")
        ButtonOuvrir.Text = trans("OuvrirCompet")
        ButtonEnregistrer.Text = trans("Enregistrer")
        ButtonExporter.Text = trans("ExportTxtCompet")
        ButtonImporterInscrits.Text = trans("ImportTxtInscr")
        ButtonImporterManches.Text = trans("ImportTxtMan")
        ButtonRetour.Text = trans("Continuer")
        ToolTip1.SetToolTip(ButtonRetour, trans("RetourMenuPrin"))
        OpenFileDialog1.Filter = trans("FichiersWP") & " (*.wpf) |*.wpf"
        SaveFileDialog1.Filter = OpenFileDialog1.Filter
    End Sub

    Private Sub identitecompet_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Runs at each showing, so values changed in laCompet or DetailNomFichier while the form
        ' was hidden reach the fields.
        If Visible Then afficher()
    End Sub

    Private Sub identitecompet_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' lire comes first so that typed edits are in laCompet when sauvegarde writes; with no
        ' file named, sauvegarde writes nothing.
        lire()
        sauvegarde()
    End Sub

    ' laCompet vers les champs
    Private Sub afficher()
        TextBoxNom.Text = laCompet.nom
        TextBoxTitre.Text = laCompet.titre
        TextBoxVille.Text = laCompet.ville
        TextBoxClub.Text = laCompet.club
        ' A date left at Nothing is Date.MinValue, below DateTimePicker.MinDate, which would
        ' throw; in that case the picker keeps the value it already has.
        If laCompet.date1 <> Nothing Then DateTimePicker1.Value = laCompet.date1
        If laCompet.date2 <> Nothing Then DateTimePicker2.Value = laCompet.date2
        ' DetailNomFichier holds the path without .wpf, so the extension is added only for
        ' display; export writes under that name, so the button is enabled only while a name
        ' exists.
        LabelFichier.Text = trans("Fichier:") & " " & IIf(DetailNomFichier = "", "", DetailNomFichier & ".wpf")
        ButtonExporter.Enabled = DetailNomFichier <> ""
    End Sub

    ' les champs vers laCompet
    Private Sub lire()
        laCompet.nom = TextBoxNom.Text
        laCompet.titre = TextBoxTitre.Text
        laCompet.ville = TextBoxVille.Text
        laCompet.club = TextBoxClub.Text
        ' .Date drops the time of day the picker holds (Now after ButtonNouveau), so only the day
        ' is stored.
        laCompet.date1 = DateTimePicker1.Value.Date
        laCompet.date2 = DateTimePicker2.Value.Date
        dater()
    End Sub

    Private Sub dater()
        ' dater runs after lire and after each load, so jour, mois and an are taken from the date1
        ' just set.
        jour = ajoutZero(laCompet.date1.Day)
        mois = ajoutZero(laCompet.date1.Month)
        an = laCompet.date1.Year
    End Sub

    ' fichier = chemin complet du .wpf
    Private Sub nommer(ByVal fichier As String)
        ' Option Compare Text makes this test ignore case, so ".WPF" is cut too;
        ' "D:\WP-data\Course.wpf" gives DetailNomFichier "D:\WP-data\Course".
        If Microsoft.VisualBasic.Right(fichier, 4) = ".wpf" Then fichier = Microsoft.VisualBasic.Left(fichier, Len(fichier) - 4)
        DetailNomFichier = fichier
        ' Slashes become backslashes only for the search, since Replace keeps the length;
        ' "D:/a/Course" gives "Course", and a name with no separator is kept whole (InStrRev gives
        ' 0, Mid starts at 1).
        NomFichierSeul = Mid(fichier, InStrRev(Replace(fichier, "/", "\"), "\") + 1)
    End Sub

    ''' <summary>
    ''' Enregistre sans rien afficher (appelée après chaque modification et par le timer) ; rien tant
    ''' qu'aucun fichier n'est nommé.
    ''' </summary>
    Public Sub sauvegarde()
        ' A competition that was never named stays in memory only, for the timer and for every
        ' caller after a change alike.
        If DetailNomFichier = "" Then Exit Sub
        ' Only the part after Chr(191) is read back, in chargerfichier; the path itself is taken
        ' from the file actually opened.
        laCompet.categories = DetailNomFichier & Chr(191) & optRegleChar
        ' raccourcir, tassermanches and rassembler run before every write; after reading,
        ' chargerfichier runs diviser and then detassermanches.
        raccourcir()
        tassermanches()
        rassembler()
        sauvertout(DetailNomFichier)
    End Sub

    Public Sub SauvegardeSurDemande()
        ' The name is asked only the first time; the chosen path ends in .wpf, which nommer
        ' strips.
        If DetailNomFichier = "" Then
            SaveFileDialog1.InitialDirectory = dossierWP()
            SaveFileDialog1.FileName = laCompet.nom
            If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub
            nommer(SaveFileDialog1.FileName)
        End If
        sauvegarde()
        LogMessages(Now & " " & trans("CompetEnrFic") & " " & DetailNomFichier & ".wpf")
        MsgBox(trans("CompetEnrFic") & " " & DetailNomFichier & ".wpf", MsgBoxStyle.Information, "WindPointage")
        ' This can run while the form is hidden, so the fields are refreshed only when it is
        ' shown.
        If Visible Then afficher()
    End Sub

    ''' <summary>
    ''' Ouvre un .wpf ; le chemin peut finir par des espaces (arguments de la ligne de commande
    ''' rejoints par principal.chargefichier).
    ''' </summary>
    Public Sub chargerfichier(ByVal fichier As String)
        fichier = Trim(fichier)
        ' When the read fails, the steps below are skipped and DetailNomFichier still names the
        ' previous file.
        Try
            chargertout(fichier)
        Catch ex As Exception
            listedeserreurs(ex.Message, "sub chargerfichier")
            MsgBox(trans("FormatFicIncorrect") & " " & fichier, MsgBoxStyle.Critical, "WindPointage")
            Exit Sub
        End Try
        Array.Clear(pointageManche, 0, pointageManche.Length)
        diviser()
        detassermanches()
        nommer(fichier)
        ' A file whose categories is Nothing leaves optRegleChar as it was.
        If laCompet.categories IsNot Nothing Then optRegleChar = CInt(laCompet.categories.Split(Chr(191))(1))
        dater()
        compterLesNoms()
        principal.grise()
        LogMessages(Now & " " & trans("CompetOuvFic") & " " & fichier)
        ' The check exists because the loader can also run from principal.chargefichier while this
        ' form is hidden.
        If Visible Then afficher()
    End Sub

    Private Sub ButtonNouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNouveau.Click
        ' The current competition is saved while DetailNomFichier still names it; once the name is
        ' cleared below, every sauvegarde does nothing until Enregistrer asks for a new one.
        lire()
        sauvegarde()
        laCompet = New competition
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        DetailNomFichier = ""
        NomFichierSeul = ""
        optRegleChar = 0
        compterLesNoms()
        DateTimePicker1.Value = Now
        DateTimePicker2.Value = Now
        LogMessages(Now & " " & trans("NouvCompet"))
        afficher()
    End Sub

    Private Sub ButtonOuvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOuvrir.Click
        OpenFileDialog1.InitialDirectory = dossierWP()
        ' Cancel leaves the open competition as it is; otherwise it is saved before chargerfichier
        ' replaces the globals.
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub
        lire()
        sauvegarde()
        chargerfichier(OpenFileDialog1.FileName)
    End Sub

    Private Sub ButtonEnregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEnregistrer.Click
        lire()
        SauvegardeSurDemande()
    End Sub

    Private Sub ButtonExporter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExporter.Click
        lire()
        ' This is reachable only once a file is named (afficher enables the button); both text
        ' files take DetailNomFichier as their base.
        sauveinscritstxt(DetailNomFichier)
        sauvemanchestxt(DetailNomFichier)
        LogMessages(Now & " " & trans("ExportTerm") & " " & DetailNomFichier & ".wp1 / .wp2")
        MsgBox(trans("ExportTerm") & ControlChars.Lf & trans("Fichier:") & " " & DetailNomFichier & ".wp1 / .wp2", MsgBoxStyle.Information)
    End Sub

    Private Sub ButtonImporterInscrits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImporterInscrits.Click
        ' importerTxt only sets the folder and filter of OpenFileDialog2 for the import that
        ' follows; the result is saved afterwards if a file is named.
        importerTxt("wp1")
        importerinscritstxt()
        afficher()
        sauvegarde()
    End Sub

    Private Sub ButtonImporterManches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImporterManches.Click
        importerTxt("wp2")
        importermanchestxt()
        sauvegarde()
    End Sub

    Private Sub importerTxt(ByVal ext As String)
        OpenFileDialog2.InitialDirectory = dossierWP()
        ' ext "wp2" gives a filter that shows only *.wp2 files.
        OpenFileDialog2.Filter = trans("FichiersWP") & " (*." & ext & ") |*." & ext
    End Sub
End Class
