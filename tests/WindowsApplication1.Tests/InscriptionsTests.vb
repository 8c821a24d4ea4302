Imports WindowsApplication1.My.MyProject
Imports NPOI.SS.UserModel

''' <summary>
''' The entrants window (Inscriptions): register, edit in the grid, delete, merge, search and
''' filter, undo, empty the list; import by paste, .txt, .csv, another .wpf, .xls and .xlsx; export
''' to .xls, .txt, .csv and the clipboard. A UI timer plays the user at each modal window: file
''' dialogs get the path, the input box the text, message boxes Yes where offered, else OK.
''' </summary>
Public Class InscriptionsTests
    Implements IDisposable

    ''' <summary>
    ''' A temporary folder with a space in its name, deleted with everything in it by Dispose.
    ''' </summary>
    Private ReadOnly dossier As String = Path.Combine(Path.GetTempPath(), "inscriptions test")
    Private ReadOnly journal As New GardeJournal
    ''' <summary>
    ''' A 50 ms UI timer; its Tick runs inside each modal dialog's loop and plays the user there
    ''' (Jouer).
    ''' </summary>
    Private ReadOnly pilote As New Timer With {.Interval = 50}
    ''' <summary>
    ''' What Jouer enters in the next dialog: the file path, the file type index and the input box
    ''' text. Tests set them before clicking.
    ''' </summary>
    Private fichier As String, typeFichier As Integer, saisie As String
    ''' <summary>
    ''' Title of every message box seen, which the tests count.
    ''' </summary>
    Private ReadOnly boites As New List(Of String)
    Private ReadOnly f As Inscriptions = Forms.Inscriptions

    Public Sub New()
        Directory.CreateDirectory(dossier)
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        ' The undo stack is cleared so each test counts only its own operations.
        PileOperationsInscriptions.Clear()
        DetailNomFichier = "" : NomFichierSeul = "coupe" : nGroupe = 0
        Global.WindowsApplication1.My.Settings.LanceAutoApp = False
        AddHandler pilote.Tick, AddressOf Jouer
        pilote.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        pilote.Dispose()
        ' Clears the entry line so the next test starts with blank fields on the shared form.
        f.viderLigneSaisie()
        Directory.Delete(dossier, True)
        journal.Dispose()
    End Sub

    Private Sub Jouer(sender As Object, e As EventArgs)
        ' Copied with ToArray because answering a dialog closes it and changes OpenForms during
        ' the loop.
        For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToArray()
            Dim boutons = d.Controls.OfType(Of Button)().ToList()
            If d.GetType().Name = "DialogForm" Then ' open or save dialog
                Dim listes = d.Controls.OfType(Of ComboBox)().ToList()
                ' The first combo box is the file type list, the second the file name.
                listes(0).SelectedIndex = typeFichier
                listes(1).Text = fichier
                boutons.First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
            ElseIf d.GetType().Name = "MessageBoxForm" Then
                boites.Add(d.Text)
                ' Setting DialogResult closes the modal box; Yes is chosen where offered, so
                ' confirmations are accepted.
                d.DialogResult = If(boutons.Any(Function(b) b.Text = "Yes"), DialogResult.Yes, DialogResult.OK)
            Else ' input box
                ' Any other modal form is taken as the input box: its first text box gets saisie.
                d.Controls.OfType(Of TextBox)().First().Text = saisie
                boutons.First(Function(b) b.Text = "OK").PerformClick()
            End If
        Next
    End Sub

    Private Shared Sub Remplir(n As Integer)
        For i = 1 To n
            ' Slot i gets number i, name NOMi and sail number 10+i. Even slots are LASER, odd
            ' OPTIMIST, and slots 1 and 2 Junior, so slot 3 is "3 NOM3 Prenom OPTIMIST Senior 13
            ' CV3".
            inscrits(0, i) = CStr(i) : inscrits(1, i) = "NOM" & i : inscrits(2, i) = "Prenom"
            inscrits(3, i) = If(i Mod 2 = 0, "LASER", "OPTIMIST") : inscrits(4, i) = If(i <= 2, "Junior", "Senior")
            inscrits(5, i) = CStr(10 + i) : inscrits(6, i) = "CV" & i
        Next
    End Sub

    Private Sub Ouvrir(n As Integer)
        ' The arrays are filled first, then the boxes and the grid are rebuilt from them so the
        ' form shows that state.
        Remplir(n)
        f.Show()
        f.viderLigneSaisie()
        f.actualiserBoxes()
        f.regenereDatagridView1()
    End Sub

    Private Sub Inscrire(ParamArray champs() As String)
        ' Field order: name, first name, class, category, sail number, club; Button1 registers.
        f.TextBox1.Text = champs(0) : f.TextBox2.Text = champs(1) : f.ComboBox4.Text = champs(2)
        f.ComboBox1.Text = champs(3) : f.TextBox3.Text = champs(4) : f.ComboBox3.Text = champs(5)
        f.Button1.PerformClick()
    End Sub

    ''' <summary>Slots 1 to 6, columns 0 to 6, empty slots left out.</summary>
    Private Shared Function Liste() As String
        ' A slot counts as taken when its name (field 1) is non-empty.
        Return String.Join(" / ", Enumerable.Range(1, 6).Where(Function(i) inscrits(1, i) <> "").
            Select(Function(i) String.Join(" ", Enumerable.Range(0, 7).Select(Function(c) inscrits(c, i)))))
    End Function

    Private Function Grille(colonne As Integer) As String
        ' One column in display order, commas between; empty cells give "".
        Return String.Join(",", f.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(colonne).Value)))
    End Function

    Private Sub Choisir(numero As String, Optional colonne As Integer = 1)
        ' The row is found by the number in column 0, not by index, so it works on a filtered or
        ' sorted grid.
        Dim r = f.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(x) CStr(x.Cells(0).Value) = numero)
        f.DataGridView1.CurrentCell = r.Cells(colonne)
        r.Selected = True
    End Sub

    Private Sub Taper(numero As String, colonne As Integer, texte As String)
        Choisir(numero, colonne)
        f.DataGridView1.EditingControl.Text = texte
        ' colonne Mod 6 + 1 is always another column from 1 to 6: 6 gives 1 and 3 gives 4.
        f.DataGridView1.CurrentCell = f.DataGridView1.Item(colonne Mod 6 + 1, f.DataGridView1.CurrentCell.RowIndex) ' leaving the cell ends the edit
    End Sub

    Private Sub Manche(ParamArray passages() As String)
        ' Crossings of race 0 in group 0, in order.
        For i = 0 To passages.Length - 1 : pointageManche(i, 0, 0) = passages(i) : Next
    End Sub

    Private Shared Function Passages() As String
        ' The first four passages of race 0, group 0; empty ones leave "", as in "2,1,1,".
        Return String.Join(",", Enumerable.Range(0, 4).Select(Function(i) pointageManche(i, 0, 0)))
    End Function

    <Fact>
    Public Sub InscrireModifierSupprimerPuisToutAnnuler()
        Ouvrir(0)
        ' Typed in mixed case: the name comes back upper case, the first name capitalised and the
        ' sail number upper case.
        Inscrire("dupont", "jEAN", "LASER", "Senior", "fra1", "CVA")
        Inscrire("martin", "paul", "LASER", "Junior", "fra2", "CVB")
        Taper("2", 6, "CVZ")
        Choisir("1")
        f.SupprimerlaligneToolStripMenuItem.PerformClick()
        ' After the delete, the remaining entrant is renumbered 1 and keeps the edited club.
        Assert.Equal("1 MARTIN Paul LASER Junior FRA2 CVZ", Liste())
        Assert.Equal("1", Grille(0))

        For Each attendu In {"1 DUPONT Jean LASER Senior FRA1 CVA / 2 MARTIN Paul LASER Junior FRA2 CVZ",
                             "1 DUPONT Jean LASER Senior FRA1 CVA / 2 MARTIN Paul LASER Junior FRA2 CVB",
                             "1 DUPONT Jean LASER Senior FRA1 CVA", ""}
            ' Each undo reverts one operation, last first: delete, edit, second registration,
            ' first registration.
            f.AnnulerDernièreOpérationToolStripMenuItem.PerformClick()
            Assert.Equal(attendu, Liste())
        Next
        Assert.Equal("", Grille(1))
        Assert.Equal(2, boites.Count) ' one box for the edit, one for the delete
    End Sub

    <Fact>
    Public Sub RegrouperDeuxInscritsPuisAnnulerRendLaMancheEtLaListe()
        Ouvrir(3)
        ' The classes of group 0, with entrants 3, 2 and 1 scored in race 0.
        groupeClasses(0, 0) = "OPTIMIST" : groupeClasses(0, 1) = "LASER"
        Manche("3", "2", "1")
        Dim avant = Liste()
        ' The input box answer is the sail number to merge the selected entrant into.
        saisie = "11"
        Choisir("2")
        f.Regrouper2inscritsToolStripMenuItem.PerformClick()
        Assert.Equal("2,1,1,", Passages()) ' 12's passage goes to 11, 13 moves up to slot 2
        Assert.Equal("1 NOM1 Prenom OPTIMIST Junior 11 CV1 / 2 NOM3 Prenom OPTIMIST Senior 13 CV3", Liste())

        f.AnnulerDernièreOpérationToolStripMenuItem.PerformClick()
        Assert.Equal("3,2,1,", Passages())
        Assert.Equal(avant, Liste())
    End Sub

    <Fact>
    Public Sub ChercherEtFiltrerParCategorieEtClasse()
        Ouvrir(4)
        ' Searches by part of the name and of the class, typed in another case.
        f.TextBox1.Text = "nom" : f.ComboBox4.Text = "las"
        f.Button8.PerformClick()
        f.DataGridView1.CurrentCell = f.DataGridView1.Item(2, 1) ' the name of the row left keeps its text
        Assert.Equal({"2,4", "NOM2,NOM4"}, {Grille(0), Grille(1)})
        f.Button9.PerformClick()
        ' The lists allow several selections, so the first item is deselected after choosing one;
        ' only Seniors (3 and 4) remain.
        f.ListBox1.SelectedItem = "Senior" : f.ListBox1.SetSelected(0, False)
        Assert.Equal("4,3", Grille(0))
        f.ListBox2.SelectedItem = "LASER" : f.ListBox2.SetSelected(0, False)
        Assert.Equal("4", Grille(0))
    End Sub

    <Fact>
    Public Sub ApresAvoirVideLaListeUneSuppressionSAnnule()
        Ouvrir(3)
        ' Empties the whole list.
        f.ToolStripMenuItem3.PerformClick()
        Assert.Equal("", Liste())
        Inscrire("dupont", "jean", "LASER", "Senior", "F1", "CVA")
        Inscrire("martin", "paul", "LASER", "Junior", "F2", "CVB")
        Choisir("1")
        f.SupprimerlaligneToolStripMenuItem.PerformClick()
        f.AnnulerDernièreOpérationToolStripMenuItem.PerformClick()
        Assert.Equal("1 DUPONT Jean LASER Senior F1 CVA / 2 MARTIN Paul LASER Junior F2 CVB", Liste())
    End Sub

    <Fact>
    Public Sub InscrireRefuseChampVideDoublonNumeroPrisClasseHorsGroupePointeEtAuDelaDe250()
        Ouvrir(1)
        groupeClasses(0, 0) = "OPTIMIST" : groupeClasses(0, 1) = "LASER" : Manche("1")
        ' Each of these four is refused with a box and adds nothing.
        Inscrire("X", "", "OPTIMIST", "Senior", "F9", "CV")       ' a field left empty
        Inscrire("nom1", "PRENOM", "optimist", "junior", "F9", "CV")   ' same entrant, other case
        Inscrire("X", "Y", "OPTIMIST", "Senior", "11", "CV")     ' sail number taken
        Inscrire("X", "Y", "FINN", "Senior", "F9", "CV")         ' class outside the groups once scored
        Assert.Equal("1 NOM1 Prenom OPTIMIST Junior 11 CV1", Liste())
        Inscrire("X", "Y", "OPTIMIST", "Senior", "F9", "CV")
        ' Both are accepted: 3 entrants.
        Inscrire("Z", "Y", "LASER", "Senior", "F8", "CV")        ' the group's second class
        Assert.Equal(3, nbInscrits)

        Ouvrir(250)
        ' The list is full, so this fifth box refuses it.
        Inscrire("X", "Y", "OPTIMIST", "Senior", "F999", "CV")
        Assert.Equal(250, nbInscrits)
        Assert.Equal(5, boites.Count)
        Assert.Equal(2, PileOperationsInscriptions.Count) ' only the accepted ones can be undone
    End Sub

    <Fact>
    Public Sub SupprimerEstRefuseUneFoisPointeEtRenumeroteLesPassagesSinon()
        Ouvrir(3)
        ' Entrants 3 and 2 are scored.
        Manche("3", "2")
        Choisir("2")
        ' Refused, since entrant 2 is scored.
        f.SupprimerlaligneToolStripMenuItem.PerformClick()
        Assert.Equal(3, nbInscrits)
        Choisir("1")
        ' Entrant 1 is not scored, so it goes; the others move up and the passages are renumbered,
        ' 3 to 2 and 2 to 1.
        f.SupprimerlaligneToolStripMenuItem.PerformClick()
        Assert.Equal("1 NOM2 Prenom LASER Junior 12 CV2 / 2 NOM3 Prenom OPTIMIST Senior 13 CV3", Liste())
        Assert.Equal("2,1,,", Passages())
    End Sub

    ''' <summary>
    ''' Written through IWorkbook so one builder serves .xls and .xlsx: translated headers, then
    ''' three rows whose empty strings leave no cell at all.
    ''' </summary>
    Private Sub Classeur(classeur As IWorkbook, nom As String)
        Dim feuille = classeur.CreateSheet("inscrits")
        Dim lignes = {{"Nom", "Prenom", "Classe", "Categorie", "Num", "Club"}.Select(AddressOf trans).ToArray(), ({"DURAND", "marc", "LASER", "Senior", "FRA 7", "CVX"}),
                      ({"SANSCLUB", "eve", "LASER", "Senior", "FRA9", ""}), ({"ROUX", "Ana", "LASER", "Junior", "", "CVX"})}
        For r = 0 To 3
            Dim ligne = feuille.CreateRow(r)
            For c = 0 To 5
                If lignes(r)(c) <> "" Then ligne.CreateCell(c).SetCellValue(lignes(r)(c))
            Next
        Next
        feuille.GetRow(3).CreateCell(4).SetCellValue(123.0) ' a sail number typed as a number
        Using s = File.Create(Path.Combine(dossier, nom)) : classeur.Write(s) : End Using
    End Sub

    <Fact>
    Public Sub ImporterParCollageTxtCsvWpfXlsEtXlsxPuisAnnulerLImport()
        ' Two lines, tab-separated in e.txt and on the clipboard; e.csv holds only the first, with
        ' ";".
        Dim lignes = "DURAND|marc|LASER|Senior|FRA 7|CVX" & vbCrLf & "PETIT|luc|OPTIMIST|Junior|F8|CVY" & vbCrLf
        File.WriteAllText(Path.Combine(dossier, "e.txt"), lignes.Replace("|", vbTab))
        File.WriteAllText(Path.Combine(dossier, "e.csv"), "DURAND;marc;LASER;Senior;FRA7;CVX" & vbCrLf)
        Remplir(2)
        ' Field 9 is cleared too, so slot 1 is fully empty in the saved file.
        For c = 0 To 9 : inscrits(c, 1) = Nothing : Next ' the other competition holds NOM2 alone
        ' Saved as autre.wpf in the folder, then the name is reset so nothing else writes there.
        DetailNomFichier = Path.Combine(dossier, "autre") : Forms.identitecompet.sauvegarde() : DetailNomFichier = ""
        Classeur(New NPOI.HSSF.UserModel.HSSFWorkbook(), "e.xls")
        Classeur(New NPOI.XSSF.UserModel.XSSFWorkbook(), "e.xlsx")
        Array.Clear(inscrits, 0, inscrits.Length)
        Ouvrir(1)
        ' Every import adds after NOM1, starting at number 2.
        Dim deux = "1 NOM1 Prenom OPTIMIST Junior 11 CV1 / 2 DURAND Marc LASER Senior FRA7 CVX"
        Dim sources As New List(Of (Action, String)) From {
            (Sub()
                 Clipboard.SetText(lignes.Replace("|", vbTab))
                 f.InscritsParCollerDe6ColonesToolStripMenuItem.PerformClick()
             End Sub, deux & " / 3 PETIT Luc OPTIMIST Junior F8 CVY"),
            (Sub() Lire(f.InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem, "e.txt", 0), deux & " / 3 PETIT Luc OPTIMIST Junior F8 CVY"),
            (Sub() Lire(f.InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem, "e.csv", 1), deux),
            (Sub() Lire(f.ListeDinscritsDunFichierCompétitionWindPointageToolStripMenuItem, "autre.wpf", 0), "1 NOM1 Prenom OPTIMIST Junior 11 CV1 / 2 NOM2 Prenom LASER Junior 12 CV2"),
            (Sub() Lire(f.InscritsDepuisExcelToolStripMenuItem, "e.xls", 0), deux & " / 3 ROUX Ana LASER Junior 123 CVX"),
            (Sub() Lire(f.InscritsDepuisExcelToolStripMenuItem, "e.xlsx", 0), deux & " / 3 ROUX Ana LASER Junior 123 CVX")}
        For Each source In sources
            source.Item1()
            Assert.Equal(source.Item2, Liste())
            ' The grid must show exactly as many rows as there are entrants.
            Assert.Equal(nbInscrits, f.DataGridView1.RowCount)
            f.ToolStripMenuItem2.PerformClick() ' undo the last import
            ' Undo returns to NOM1 alone, so every source starts from the same state.
            Assert.Equal("1 NOM1 Prenom OPTIMIST Junior 11 CV1", Liste())
        Next
    End Sub

    Private Sub Lire(menu As ToolStripMenuItem, nom As String, type As Integer)
        ' Jouer types this path and file type into the dialog the menu opens.
        fichier = Path.Combine(dossier, nom) : typeFichier = type
        menu.PerformClick()
    End Sub

    <Fact>
    Public Sub LImportSauteLesDoublonsEtUnNumeroDejaPrisDansLaClasse()
        Ouvrir(2)
        ' A duplicate of NOM1 in another case is skipped silently.
        Clipboard.SetText("nom1	prenom	OPTIMIST	Junior	11	CV1" & vbLf & "AUTRE	a	LASER	Senior	12	CVX" & vbLf & "NEUF	b	OPTIMIST	Senior	12	CVY" & vbLf)
        f.InscritsParCollerDe6ColonesToolStripMenuItem.PerformClick()
        Assert.Equal("1 NOM1 Prenom OPTIMIST Junior 11 CV1 / 2 NOM2 Prenom LASER Junior 12 CV2 / 3 NEUF B OPTIMIST Senior 12 CVY", Liste())
        Assert.Equal(2, boites.Count) ' 12 refused in LASER, only a warning in OPTIMIST
    End Sub

    <Fact>
    Public Sub AnnulerLImportLaisseAChaqueInscritSonNumero()
        Ouvrir(1)
        Clipboard.SetText("DURAND	marc	LASER	Senior	F7	CVX" & vbLf)
        f.InscritsParCollerDe6ColonesToolStripMenuItem.PerformClick()
        Inscrire("apres", "eve", "LASER", "Senior", "F8", "CVA")
        f.ToolStripMenuItem2.PerformClick()
        ' The entrant registered after the import keeps its place and takes number 2.
        Assert.Equal("1 NOM1 Prenom OPTIMIST Junior 11 CV1 / 2 APRES Eve LASER Senior F8 CVA", Liste())
        Taper("2", 6, "CVZ") ' the grid's number leads the edit to the entrant shown
        ' The edit reaches slot 2, the entrant the grid shows with number 2.
        Assert.Equal("CVZ", inscrits(6, 2))
    End Sub

    <Fact>
    Public Sub ExporterVersXlsTxtCsvEtPressePapiers()
        Ouvrir(2)
        ' Field 8, exported last under the PlacesDepart header.
        inscrits(8, 1) = "3 - 5"
        laCompet = New competition With {.club = "CVB", .ville = "Brest", .nom = "Coupe", .titre = "Finale"}
        f.regenereDatagridView1()
        Dim lignes = {"NOM2 Prenom LASER Junior 12 CV2 ", "NOM1 Prenom OPTIMIST Junior 11 CV1 3 - 5"}
        For Each export In {("liste.txt", 0, vbTab), ("liste.csv", 1, ";")}
            fichier = Path.Combine(dossier, export.Item1) : typeFichier = export.Item2
            f.VersFichierTXTséparateurTabulationToolStripMenuItem.PerformClick()
            ' Spaces become the separator, but the double replace restores " - " inside "3 - 5":
            ' "3 - 5" becomes "3;-;5", then "3 - 5".
            Assert.Equal(lignes.Select(Function(l) l.Replace(" ", export.Item3).Replace(export.Item3 & "-" & export.Item3, " - ")), File.ReadAllLines(fichier))
        Next
        f.CopierToolStripMenuItem.PerformClick()
        ' The first clipboard line is the header and is skipped.
        Assert.Equal(lignes.Select(Function(l) l.Replace(" ", vbTab).Replace(vbTab & "-" & vbTab, " - ")), Clipboard.GetText().Split(vbLf).Skip(1))

        fichier = Path.Combine(dossier, "liste.xls") : typeFichier = 0
        f.VersExcelToolStripMenuItem.PerformClick()
        Using s = File.OpenRead(fichier)
            Dim feuille = New NPOI.HSSF.UserModel.HSSFWorkbook(s).GetSheetAt(0)
            Dim texte = Function(r As Integer) String.Join(" ", Enumerable.Range(0, 7).Select(Function(c) feuille.GetRow(r).GetCell(c)?.ToString()))
            Dim titres = String.Join(" ", {"Nom", "Prenom", "Classe", "Categorie", "Num", "Club", "PlacesDepart"}.Select(AddressOf trans))
            ' The club is on sheet row 0, the headers on row 5 and the entrants from row 6.
            Assert.Equal({"CVB", titres}, {texte(0).Trim(), texte(5)})
            Assert.Equal({lignes(0), "NOM1 Prenom OPTIMIST Junior 11 CV1   3 - 5"}, {texte(6), texte(7)})
        End Using
    End Sub
End Class
