' Fills and filters the registration grid of the Inscriptions form from the inscrits table, where
' the second index picks a registrant (slots 1 to 250) and the first index picks a field (3 class,
' 4 category, 6 club). regenereDatagridView1 passes each registrant through selectionClasse, then
' selectionCategorie, then affichageLigne, so a row is shown only if it passes both the class list
' (ListBox2) and the category list (ListBox1). The recenser and compte methods sort one field in
' descending order so that empty entries fall to the end. They then collapse adjacent duplicates
' into distinct lists, which feed the list and combo boxes. Grid edits are detected by pairing
' CellBeginEdit with CellValueChanged, and Option Compare Text makes = and Like on strings ignore
' case here.
Option Compare Text



Partial Public Class Inscriptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passes row y on to the category filter when the class list's current item is the all-classes
    ''' entry, or when the row's class matches a selected item.
    ''' </summary>
    Public Sub selectionClasse(ByVal y As Integer)

        ' Only the item at SelectedIndex is tested against the "all" entry. With no selection,
        ' no row is passed on.
        Dim listBoxSelected As String = If(ListBox2.SelectedIndex < 0, "", ListBox2.Items.Item(ListBox2.SelectedIndex))
        If listBoxSelected = trans("ToutesCla") Then
            selectionCategorie(y)
            Exit Sub
        End If
        ' Each selected item is used as a Like pattern against the row's class field, so case is
        ' ignored and any * or ? in an item acts as a wildcard.
        For Each obj In ListBox2.SelectedItems
            If inscrits(3, y) Like CStr(obj) Then
                selectionCategorie(y)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same test as selectionClasse, but on the category field (index 4) against ListBox1, and it
    ''' ends in affichageLigne; it is reached only after the class test has passed.
    ''' </summary>
    Public Sub selectionCategorie(ByVal y As Integer)
        Dim listBoxSelected As String = If(ListBox1.SelectedIndex < 0, "", ListBox1.Items.Item(ListBox1.SelectedIndex))
        If listBoxSelected = trans("ToutesCateg") Then
            affichageLigne(y)
            Exit Sub
        End If
        For Each obj In ListBox1.SelectedItems
            If inscrits(4, y) Like CStr(obj) Then
                affichageLigne(y)
            End If
        Next

    End Sub

    Public Sub affichageLigne(ByVal y As Integer)
        Dim data() As Object
        ' Copies fields 0 to 6 and field 8 of row y into eight values, so field 7 is not shown and
        ' the grid's ninth column gets no value.
        data = New Object(7) {}
        data(0) = inscrits(0, y)
        data(1) = inscrits(1, y)
        data(2) = inscrits(2, y)
        data(3) = inscrits(3, y)
        data(4) = inscrits(4, y)
        data(5) = inscrits(5, y)
        data(6) = inscrits(6, y)
        ' Grid column 7, headed PlacesDepart, takes field 8.
        data(7) = inscrits(8, y)
        ' The row gets its cells before it joins the grid: under Mono a row added from values starts the edit of its first cell empty.
        Dim ligne As New DataGridViewRow : ligne.CreateCells(DataGridView1, data) : DataGridView1.Rows.Add(ligne)
    End Sub

    Public Sub regenereDatagridView1()

        ' compterLesNoms runs before nbInscrits is read by the loop below.
        compterLesNoms()
        DataGridView1.Rows.Clear()

        With DataGridView1
            ' Nine columns are made although each row supplies only eight values; column 0 holds
            ' field 0 and is hidden below.
            .ColumnCount = 9
            'Add Column Header text.
            .Columns(0).Name = trans("NumEnr")
            .Columns(1).Name = trans("Nom")
            .Columns(1).Width = 140
            .Columns(2).Name = trans("Prenom")
            .Columns(3).Name = trans("Classe")
            .Columns(3).Width = 70
            .Columns(4).Name = trans("Categorie")
            .Columns(4).Width = 70
            .Columns(5).Name = trans("Num")
            .Columns(5).Width = 50
            .Columns(6).Name = trans("Club")
            .Columns(6).Width = 180
            .Columns(7).Name = trans("PlacesDepart")
            .Columns(7).Width = 125

            .Columns(0).Visible = False

            .AlternatingRowsDefaultCellStyle.BackColor = Color.Azure
        End With
        DataGridView1.EditMode = DataGridViewEditMode.EditOnEnter

        Dim c As Integer

        ' Walking from nbInscrits down to 1 adds rows in reverse index order, so registrant
        ' nbInscrits becomes the top row and slots above nbInscrits are never shown.
        For c = nbInscrits To 1 Step -1
            selectionClasse(c)
        Next
        For y = 0 To DataGridView1.RowCount - 1
            ' Rows whose name cell matches the translated NONINSCRIT text as a Like pattern get
            ' red text in columns 1 to 6; column 7 keeps its colour.
            If CStr(DataGridView1.Rows(y).Cells.Item(1).Value) Like trans("NONINSCRIT") Then
                For x As Byte = 1 To 6
                    DataGridView1.Rows(y).Cells.Item(x).Style.ForeColor = Color.Red
                Next
            End If
        Next

        ' Lets pending window messages, such as repaints of the refilled grid, run before the
        ' label is updated.
        Application.DoEvents()
        ' RowCount is the number of rows that passed both filters; for example, 12 rows gives "12
        ' " followed by the inscrSelec text.
        Label1.Text = DataGridView1.RowCount & " " & trans("inscrSelec")
        Label1.ForeColor = Color.Blue

        gestionBoutons()

        ' Clearing the selection last leaves no row highlighted after the rebuild.
        DataGridView1.ClearSelection()

    End Sub

    Private Sub DataGridView1_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        ' Mono raises this for each cell of a row being added too, and when rows cleared or removed end an edit left
        ' unchanged: only a change of the current cell from its value when its edit began is an edit.
        If e.RowIndex <> DataGridView1.CurrentCellAddress.Y OrElse e.ColumnIndex <> DataGridView1.CurrentCellAddress.X _
            OrElse StrComp(CStr(DataGridView1.CurrentCell.Value), valeurAvantEdition, CompareMethod.Binary) = 0 Then Exit Sub
        ' Reached only for a real change of the current cell, for example a club edited from "A"
        ' to "B". The StrComp above is binary, so a change of case alone counts as an edit even
        ' under Option Compare Text.
        modifierlacellule()
    End Sub

    ''' <summary>
    ''' Text of the current cell as it was when its edit began; it is set by CellBeginEdit and
    ''' compared in CellValueChanged.
    ''' </summary>
    Private valeurAvantEdition As String
    Private Sub DataGridView1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridView1.CellBeginEdit
        valeurAvantEdition = CStr(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value)
    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub

    Private Sub mnuQuitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Public Sub recenserLesClasses()
        ' listClasses itself is not cleared, so the counting loop below stops at the first empty
        ' entry rather than reading older contents.
        nombreClasses = 0
        For x = 1 To 250
            triClasses(x) = inscrits(3, x)
        Next
        ' Index 0 is set empty so that it holds no stale value, which also guarantees the sort has
        ' at least one empty entry.
        triClasses(0) = ""

        Array.Sort(triClasses)
        ' Sorting and then reversing gives descending order, which moves Nothing and empty strings
        ' to the end, for example B, A, A, "", Nothing.
        Array.Reverse(triClasses)

        Dim lc = 0
        Dim x1 As Integer = 0
        listClasses(0) = triClasses(0)

        ' Copies each value that differs from its neighbour, so B, A, A, "" becomes B, A, "".
        ' Nothing and "" compare equal here, so the empties collapse into one entry.
        For x1 = 1 To 249
            If triClasses(x1) <> triClasses(x1 - 1) Then
                lc = (lc + 1)
                listClasses(lc) = triClasses(x1)
            End If
        Next

        For x1 = 0 To 249
            ' Like Nothing matches only an empty string, so counting stops at the first empty
            ' entry; for B, A, "" nombreClasses ends at 2.
            If listClasses(x1) Like Nothing Then
                Exit For
            End If
            nombreClasses = (nombreClasses + 1)
        Next
    End Sub

    ''' <summary>
    ''' Like recenserToutesCategories, but only for registrants whose class matches one of the
    ''' current group's rows in groupeClasses; distinct values and counts go to listCategories.
    ''' </summary>
    Public Sub recenserCategories()
        Array.Clear(tricatego, 0, tricatego.Length)

        Dim nombreLignesGroupe As Integer
        ' The loop stops at the first empty row, so rows U15, U17 and an empty third give
        ' nombreLignesGroupe = 2; with all ten rows filled it ends at 10.
        For nombreLignesGroupe = 0 To 9
            If groupeClasses(nGroupe, nombreLignesGroupe) = Nothing Then
                Exit For
            End If
        Next

        Dim y As Integer

        Dim x1 As Integer
        For x1 = 1 To 250
            For y = 0 To nombreLignesGroupe - 1
                ' Registrants outside the group keep the cleared Nothing in tricatego, so they
                ' sort to the end with the empties.
                If inscrits(3, x1) Like groupeClasses(nGroupe, y) Then
                    tricatego(x1) = inscrits(4, x1)
                End If
            Next
        Next

        Array.Sort(tricatego)
        Array.Reverse(tricatego)
        Dim lc = 0
        ' Column 1 counts how many sorted entries share the value in column 0; the first value
        ' starts at 1 because the loop below begins at index 1.
        listCategories(0, 0) = tricatego(0)
        listCategories(0, 1) = 1

        For x1 = 1 To 249
            If tricatego(x1) <> tricatego(x1 - 1) Then
                lc = (lc + 1)
                listCategories(lc, 0) = tricatego(x1)
                listCategories(lc, 1) = 0
            End If
            ' Trace for U17, U17, U15: index 1 raises U17's count to 2, and index 2 opens U15 at 0
            ' then raises it to 1. The empty entries form a final group with its own count.
            listCategories(lc, 1) = (CInt(listCategories(lc, 1)) + 1)
        Next
    End Sub

    Public Sub recenserToutesCategories()
        ' Index 0 is not written below, so clearing leaves it Nothing rather than a value from an
        ' earlier count.
        Array.Clear(tricatego, 0, tricatego.Length)

        For x = 1 To 250
            tricatego(x) = inscrits(4, x)
        Next
        Array.Sort(tricatego)
        Application.DoEvents()

        Array.Reverse(tricatego)
        Application.DoEvents()

        ' Same descending sort and run-length count as recenserCategories, over every slot's
        ' category, into listtoutescategories.
        listtoutescategories(0, 0) = tricatego(0)
        listtoutescategories(0, 1) = 1

        Dim lc As Integer = 0
        Dim x1 As Integer = 0

        For x1 = 1 To 249
            If tricatego(x1) <> tricatego(x1 - 1) Then
                lc = (lc + 1)
                listtoutescategories(lc, 0) = tricatego(x1)
                listtoutescategories(lc, 1) = 0
            End If
            listtoutescategories(lc, 1) = (CInt(listtoutescategories(lc, 1)) + 1)
        Next
    End Sub


    ''' <summary>
    ''' Fills ComboBox1 with each distinct non-empty category, using local arrays rather than the
    ''' lists filled by the recenser methods.
    ''' </summary>
    Public Sub compteCategoriesTous()

        Dim dummycategorie(250) As String
        Array.Clear(dummycategorie, 0, dummycategorie.Length)
        Dim compteElements(1, 250) As String
        Dim strNombreElements As Integer = 0

        Dim i As Integer = 0
        Dim i2 As Integer = 0
        ComboBox1.Items.Clear()

        For i = 1 To 250
            dummycategorie(i) = inscrits(4, i)
        Next

        Array.Sort(dummycategorie)
        Array.Reverse(dummycategorie)
        compteElements(0, 0) = CStr(dummycategorie(0))
        compteElements(1, 0) = CStr(1)

        For i = 1 To 249
            If dummycategorie(i) <> dummycategorie(i - 1) Then
                i2 = i2 + 1
                compteElements(0, i2) = dummycategorie(i)
                compteElements(1, i2) = "0"
            End If
            compteElements(1, i2) = CStr(CInt(compteElements(1, i2)) + 1)
        Next
        ' Non-empty distinct values come first in descending order, so their count is the index
        ' where the empty group begins; B, A, "" gives 2.
        For i = 0 To 249
            If compteElements(0, i) <> "" Then strNombreElements = strNombreElements + 1
        Next

        ' ReDim Preserve may change only the last dimension. Shrinking it to strNombreElements
        ' columns drops the empty group, so only real categories reach the combo box.
        ReDim Preserve compteElements(1, strNombreElements - 1)
        For i = compteElements.GetLowerBound(1) To compteElements.GetUpperBound(1)
            ComboBox1.Items.Add(compteElements(0, i))
        Next
    End Sub

    ''' <summary>
    ''' Same steps as compteCategoriesTous, applied to the club field (index 6), and it fills
    ''' ComboBox3.
    ''' </summary>
    Public Sub compteClubsTous()

        Dim dummyclub(250) As String
        Dim compteElementsClubs(2, 250) As String
        Dim strNombreElements As Integer = 0
        Dim i2 As Integer = 0
        Dim i As Integer = 0

        ComboBox3.Items.Clear()

        For i = 1 To 250
            dummyclub(i) = inscrits(6, i)
        Next
        Array.Sort(dummyclub)
        Array.Reverse(dummyclub)

        compteElementsClubs(0, 0) = CStr(dummyclub(0))
        compteElementsClubs(1, 0) = CStr(1)

        For i = 1 To 249
            If dummyclub(i) <> dummyclub(i - 1) Then
                i2 = i2 + 1
                compteElementsClubs(0, i2) = dummyclub(i)
            End If
            ' A new club's count is not set to "0" first; CInt of the unset text gives 0, so the
            ' count still starts at 1.
            compteElementsClubs(1, i2) = CStr(CInt(compteElementsClubs(1, i2)) + 1)
        Next

        For i = 0 To 249
            If compteElementsClubs(0, i) <> "" Then strNombreElements = strNombreElements + 1
        Next

        ReDim Preserve compteElementsClubs(2, strNombreElements - 1)
        For i = compteElementsClubs.GetLowerBound(1) To compteElementsClubs.GetUpperBound(1)
            ComboBox3.Items.Add(compteElementsClubs(0, i))
        Next
    End Sub

    ''' <summary>
    ''' Lists the first nombreClasses entries of listClasses in ComboBox4; with no registrants,
    ''' ComboBox4 keeps its old items.
    ''' </summary>
    Public Sub comboBoxClasses()
        compterLesNoms()
        If nbInscrits = 0 Then Exit Sub
        ComboBox4.Items.Clear()

        recenserLesClasses()

        For ax = 0 To nombreClasses - 1
            ComboBox4.Items.Add(listClasses(ax))
        Next

    End Sub

    ''' <summary>
    ''' With no registrants, compteClubsTous is not called and ComboBox3 keeps its old items;
    ''' comboBoxCategories does the same for ComboBox1.
    ''' </summary>
    Public Sub comboBoxClubs()
        compterLesNoms()
        If nbInscrits = 0 Then Exit Sub

        compteClubsTous()

    End Sub

    Public Sub comboBoxCategories()
        compterLesNoms()
        If nbInscrits = 0 Then Exit Sub
        compteCategoriesTous()
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Inscrire1Nouveau()

    End Sub

    Private Sub Inscriptions_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        principal.grise()
    End Sub

    Private Sub Inscriptions_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.Control AndAlso e.KeyCode = Keys.S Then
            identitecompet.SauvegardeSurDemande()
        End If
    End Sub

    Private Sub Inscriptions_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        purgerliste()

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        OpenFileDialog1.Filter = trans("FichiersExcel") & " (*.xls & *.xlsx) |*.xls*|" & trans("FichierExcel2007") &
            " (*.xlsx) |*.xlsx|" & trans("FichierExcelAnt2007") & " (*.xls) |*.xls"
        Cxtmnudatagrid1.Text = trans("SupprLin")
        SupprimerlaligneToolStripMenuItem.Text = trans("SupprLin")
        Regrouper2inscritsToolStripMenuItem.Text = trans("Regroup2Inscr")

        Menufichiers.Text = trans("MenuFic")

        ImporterToolStripMenuItem.Text = trans("Importer")
        InscritsParCollerDe6ColonesToolStripMenuItem.Text = trans("ListInscrParCollage")
        InscritsDepuisExcelToolStripMenuItem.Text = trans("ListInscrDepuis") & " " & trans("ExcelFile") & " (.xls / .xlsx)"
        ToolStripMenuItem4.Text = trans("ListInscrDepuis") & " " & trans("OOCalcFile") & " (.ods)"
        InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem.Text = _
            trans("ListInscrDepuis") & " " & trans("textFile") & " (.txt / .csv)"
        ListeDinscritsDunFichierCompétitionWindPointageToolStripMenuItem.Text =
            trans("ListInscrDepuis") & " " & trans("WPFile") & " (.wpf)"
        CompétitionComplèteDepuisExcelToolStripMenuItem.Text = trans("CompetComplWPxls")

        XporterToolStripMenuItem.Text = trans("Exporter")
        CopierToolStripMenuItem.Text = trans("CopierListPressPap")
        VersExcelToolStripMenuItem.Text = trans("versFicExcel")
        VersFichierOpenOfficeCalcToolStripMenuItem.Text = trans("versFicOOC")
        VersFichierTXTséparateurTabulationToolStripMenuItem.Text = trans("versFicTxtSepTab")

        AnnulationToolStripMenuItem.Text = trans("Annuler")
        AnnulerDernièreOpérationToolStripMenuItem.Text = trans("AnnuDernOp")

        ToolStripMenuItem1.Text = trans("Outils")
        ToolStripMenuItem2.Text = trans("AnnuDernImp")
        ToolStripMenuItem3.Text = trans("ViderTotList")

        RechercherremplacerSurUneColonneToolStripMenuItem.Text = trans("RechRemplCol")
        ColonneClassesToolStripMenuItem.Text = trans("ColonClass")
        ColonneCatégoriesToolStripMenuItem.Text = trans("ColonCateg")
        ColonneClubsToolStripMenuItem.Text = trans("ColonClub")
        TravailSurLaLettreDeNationalitéToolStripMenuItem.Text = trans("TravailLetNatio")
        PlacesDeDépartToolStripMenuItem.Text = trans("PlacesDepart")
        PlacesDeDépartToolStripMenuItem.ToolTipText = trans("TirageSort")
        TirerAuSortToolStripMenuItem.Text = trans("TirerSort")

        EffacerToolStripMenuItem.Text = trans("EffacTirageSort")

        TSBenregistrer.Text = trans("Enregistrer")
        TSMretour.Text = trans("Continuer")
        TSMretour.ToolTipText = trans("RetourMenuPrin")
        TSBimprimer.Text = trans("Imprimer")
        TSBimprimer.ToolTipText = trans("ImprimListAff")

        Label7.Text = trans("Nom")
        Label8.Text = trans("Prenom")
        Label10.Text = trans("Categorie")
        Label11.Text = trans("Num")
        Label9.Text = trans("Classe")
        Label12.Text = trans("Club")
        ToolTip1.SetToolTip(TextBox3, trans("NePeutContQueLetChif"))

        Button1.Text = trans("Inscrire")
        ToolTip1.SetToolTip(Button1, trans("AjoutDonLinListInscr"))
        Button8.Text = trans("Chercher")
        ToolTip1.SetToolTip(Button8, trans("CherchListInscrCrit"))
        Button9.Text = trans("ViderLin")
        ToolTip1.SetToolTip(Button9, trans("ViderLinInscrSansEnr"))

        GroupBox1.Text = trans("GererInscr")

        OpenFileDialog2.Filter = trans("FichiersWP") & " (*.wpf) |*.wpf"
        OpenFileDialog4.Filter = trans("FichiersSepTab") & " (*.txt) |*.txt|" _
            & trans("FichiersSepPtVirg") & " (*.csv) |*.csv"
        SaveFileDialog3.Filter = trans("FichiersSepTab") & " (*.txt) |*.txt|" _
            & trans("FichiersSepPtVirg") & " (*.csv) |*.csv"

        OpenFileDialog5.Filter = trans("FichiersOOC") & " (*.ods) |*.ods"
        SaveFileDialog4.Filter = trans("fichierExcel") & " *.xls |*.xls"
        SaveFileDialog5.Filter = trans("FichierOOC") & " *.ods |*.ods"

        Me.Text = trans("Inscriptions") & " - WindPointage"

        ' Both filters start on their all entries before the boxes and the grid are built.
        categorieaafficher = trans("ToutesCateg")
        classeaafficher = trans("ToutesCla")

        actualiserBoxes()
        DataGridView1.Visible = True

        regenereDatagridView1()
        TextBox1.Select()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        categorieaafficher = ListBox1.SelectedItem
        ' The rebuild is skipped while ModifEnCours is set or either list is empty, so a change
        ' raised by Items.Clear removing a selection does not rebuild the grid.
        If ModifEnCours = False And ListBox1.Items.Count > 0 And ListBox2.Items.Count > 0 Then
            regenereDatagridView1()
        End If
    End Sub

    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        classeaafficher = ListBox2.SelectedItem
        If ModifEnCours = False And ListBox1.Items.Count > 0 And ListBox2.Items.Count > 0 Then
            regenereDatagridView1()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds ListBox1 as the all-categories entry followed by each distinct category, then
    ''' selects the all entry.
    ''' </summary>
    Public Sub remplirListBox1()
        ListBox1.Items.Clear()
        recenserToutesCategories()

        Dim z As Integer = 0
        ' z stops at the first empty entry, which equals the number of distinct categories, so the
        ' trailing empty group from the sort is left out; if no entry in 0 to 249 is empty, z ends
        ' at 250.
        For z = 0 To 249
            If listtoutescategories(z, 0) = Nothing Then
                Exit For
            End If
        Next
        ListBox1.Items.Add(trans("ToutesCateg"))

        For z1 As Integer = 0 To z - 1
            ListBox1.Items.Add(listtoutescategories(z1, 0))
        Next

        ' Selecting item 0 raises SelectedIndexChanged, which rebuilds the grid when both lists
        ' hold items.
        ListBox1.SelectedItem = ListBox1.Items.Item(0)
    End Sub

    Public Sub remplirListBox2()
        ListBox2.Items.Clear()

        recenserLesClasses()

        Dim y As Integer = 0
        ' Same counting as in remplirListBox1: y ends at the first empty entry of listClasses, or
        ' at 250 if none is empty.
        For y = 0 To 249
            If listClasses(y) = Nothing Then
                Exit For
            End If
        Next
        ListBox2.Items.Add(trans("ToutesCla"))

        For w = 0 To y - 1
            ListBox2.Items.Add(listClasses(w))
        Next
        ListBox2.SelectedItem = ListBox2.Items.Item(0)
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Impressionslistes.impression()

    End Sub

End Class
