Partial Class Inscriptions
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Inscriptions))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.Cxtmnudatagrid1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SupprimerlaligneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Regrouper2inscritsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Menufichiers = New System.Windows.Forms.MenuStrip
        Me.ImporterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InscritsParCollerDe6ColonesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.InscritsDepuisExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ListeDinscritsDunFichierCompétitionWindPointageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CompétitionComplèteDepuisExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.XporterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.VersExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VersFichierOpenOfficeCalcToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.VersFichierTXTséparateurTabulationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AnnulationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AnnulerDernièreOpérationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.RechercherremplacerSurUneColonneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ColonneClassesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ColonneCatégoriesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ColonneClubsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TravailSurLaLettreDeNationalitéToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PlacesDeDépartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TirerAuSortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EffacerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TSBenregistrer = New System.Windows.Forms.ToolStripButton
        Me.TSMretour = New System.Windows.Forms.ToolStripMenuItem
        Me.TSBimprimer = New System.Windows.Forms.ToolStripMenuItem
        Me.Lblnombrenoms = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.ComboBox4 = New System.Windows.Forms.ComboBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.OpenFileDialog4 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog3 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog5 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog4 = New System.Windows.Forms.SaveFileDialog
        Me.SaveFileDialog5 = New System.Windows.Forms.SaveFileDialog
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Cxtmnudatagrid1.SuspendLayout()
        Me.Menufichiers.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Fichiers Excel (*.xls & *.xlsx) |*.xls*|Fichier Excel 2007 et plus (*.xlsx) |*.xl" & _
            "sx|Fichier Excel antérieur à 2007 (*.xls) |*.xls"
        '
        'Column1
        '
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DataGridView1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DataGridView1.Location = New System.Drawing.Point(16, 141)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(865, 511)
        Me.DataGridView1.TabIndex = 10
        Me.DataGridView1.Text = "DataGridView1"
        Me.DataGridView1.Visible = False
        '
        'Cxtmnudatagrid1
        '
        Me.Cxtmnudatagrid1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SupprimerlaligneToolStripMenuItem, Me.Regrouper2inscritsToolStripMenuItem})
        Me.Cxtmnudatagrid1.Name = "Cxtmnudatagrid1"
        Me.Cxtmnudatagrid1.Size = New System.Drawing.Size(179, 48)
        Me.Cxtmnudatagrid1.Text = "Supprimer la ligne"
        '
        'SupprimerlaligneToolStripMenuItem
        '
        Me.SupprimerlaligneToolStripMenuItem.Name = "SupprimerlaligneToolStripMenuItem"
        Me.SupprimerlaligneToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.SupprimerlaligneToolStripMenuItem.Text = "Supprimer la ligne"
        '
        'Regrouper2inscritsToolStripMenuItem
        '
        Me.Regrouper2inscritsToolStripMenuItem.Name = "Regrouper2inscritsToolStripMenuItem"
        Me.Regrouper2inscritsToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.Regrouper2inscritsToolStripMenuItem.Text = "Regrouper 2 inscrits"
        '
        'Menufichiers
        '
        Me.Menufichiers.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Menufichiers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImporterToolStripMenuItem, Me.XporterToolStripMenuItem, Me.AnnulationToolStripMenuItem, Me.ToolStripMenuItem1, Me.PlacesDeDépartToolStripMenuItem, Me.TSBenregistrer, Me.TSMretour, Me.TSBimprimer})
        Me.Menufichiers.Location = New System.Drawing.Point(0, 0)
        Me.Menufichiers.Name = "Menufichiers"
        Me.Menufichiers.Size = New System.Drawing.Size(905, 27)
        Me.Menufichiers.TabIndex = 21
        Me.Menufichiers.Text = "Menu Fichier"
        '
        'ImporterToolStripMenuItem
        '
        Me.ImporterToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InscritsParCollerDe6ColonesToolStripMenuItem, Me.ToolStripSeparator4, Me.InscritsDepuisExcelToolStripMenuItem, Me.ToolStripMenuItem4, Me.ToolStripSeparator5, Me.InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem, Me.ToolStripSeparator3, Me.ListeDinscritsDunFichierCompétitionWindPointageToolStripMenuItem, Me.CompétitionComplèteDepuisExcelToolStripMenuItem})
        Me.ImporterToolStripMenuItem.Name = "ImporterToolStripMenuItem"
        Me.ImporterToolStripMenuItem.Size = New System.Drawing.Size(65, 23)
        Me.ImporterToolStripMenuItem.Text = "Importer"
        '
        'InscritsParCollerDe6ColonesToolStripMenuItem
        '
        Me.InscritsParCollerDe6ColonesToolStripMenuItem.Name = "InscritsParCollerDe6ColonesToolStripMenuItem"
        Me.InscritsParCollerDe6ColonesToolStripMenuItem.Size = New System.Drawing.Size(368, 22)
        Me.InscritsParCollerDe6ColonesToolStripMenuItem.Text = "liste d'inscrits par collage de 6 colonnes"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(365, 6)
        '
        'InscritsDepuisExcelToolStripMenuItem
        '
        Me.InscritsDepuisExcelToolStripMenuItem.Name = "InscritsDepuisExcelToolStripMenuItem"
        Me.InscritsDepuisExcelToolStripMenuItem.Size = New System.Drawing.Size(368, 22)
        Me.InscritsDepuisExcelToolStripMenuItem.Text = "Liste d'inscrits depuis fichier Excel (.xls ou .xlsx)"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(368, 22)
        Me.ToolStripMenuItem4.Text = "Liste d'inscrits depuis OpenOffice Calc (.ods)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(365, 6)
        '
        'InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem
        '
        Me.InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem.Name = "InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem"
        Me.InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem.Size = New System.Drawing.Size(368, 22)
        Me.InscritsDepuisFichierTXTséparateurTabulationToolStripMenuItem.Text = "Liste d'inscrits depuis fichier texte (txt ou csv)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(365, 6)
        '
        'ListeDinscritsDunFichierCompétitionWindPointageToolStripMenuItem
        '
        Me.ListeDinscritsDunFichierCompétitionWindPointageToolStripMenuItem.Name = "ListeDinscritsDunFichierCompétitionWindPointageToolStripMenuItem"
        Me.ListeDinscritsDunFichierCompétitionWindPointageToolStripMenuItem.Size = New System.Drawing.Size(368, 22)
        Me.ListeDinscritsDunFichierCompétitionWindPointageToolStripMenuItem.Text = "Liste d'inscrits depuis fichier compétition WindPointage"
        '
        'CompétitionComplèteDepuisExcelToolStripMenuItem
        '
        Me.CompétitionComplèteDepuisExcelToolStripMenuItem.Name = "CompétitionComplèteDepuisExcelToolStripMenuItem"
        Me.CompétitionComplèteDepuisExcelToolStripMenuItem.Size = New System.Drawing.Size(368, 22)
        Me.CompétitionComplèteDepuisExcelToolStripMenuItem.Text = "Compétition complète WindPointage depuis Excel"
        '
        'XporterToolStripMenuItem
        '
        Me.XporterToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopierToolStripMenuItem, Me.ToolStripSeparator1, Me.VersExcelToolStripMenuItem, Me.VersFichierOpenOfficeCalcToolStripMenuItem, Me.ToolStripSeparator2, Me.VersFichierTXTséparateurTabulationToolStripMenuItem})
        Me.XporterToolStripMenuItem.Name = "XporterToolStripMenuItem"
        Me.XporterToolStripMenuItem.Size = New System.Drawing.Size(62, 23)
        Me.XporterToolStripMenuItem.Text = "Exporter"
        '
        'CopierToolStripMenuItem
        '
        Me.CopierToolStripMenuItem.Name = "CopierToolStripMenuItem"
        Me.CopierToolStripMenuItem.Size = New System.Drawing.Size(325, 22)
        Me.CopierToolStripMenuItem.Text = "Copier la liste dans le presse papier"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(322, 6)
        '
        'VersExcelToolStripMenuItem
        '
        Me.VersExcelToolStripMenuItem.Name = "VersExcelToolStripMenuItem"
        Me.VersExcelToolStripMenuItem.Size = New System.Drawing.Size(325, 22)
        Me.VersExcelToolStripMenuItem.Text = "vers fichier Excel"
        '
        'VersFichierOpenOfficeCalcToolStripMenuItem
        '
        Me.VersFichierOpenOfficeCalcToolStripMenuItem.Name = "VersFichierOpenOfficeCalcToolStripMenuItem"
        Me.VersFichierOpenOfficeCalcToolStripMenuItem.Size = New System.Drawing.Size(325, 22)
        Me.VersFichierOpenOfficeCalcToolStripMenuItem.Text = "vers fichier Open Office Calc"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(322, 6)
        '
        'VersFichierTXTséparateurTabulationToolStripMenuItem
        '
        Me.VersFichierTXTséparateurTabulationToolStripMenuItem.Name = "VersFichierTXTséparateurTabulationToolStripMenuItem"
        Me.VersFichierTXTséparateurTabulationToolStripMenuItem.Size = New System.Drawing.Size(325, 22)
        Me.VersFichierTXTséparateurTabulationToolStripMenuItem.Text = "vers fichier texte (séparateur ""tabulation"" ou "";"")"
        '
        'AnnulationToolStripMenuItem
        '
        Me.AnnulationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnnulerDernièreOpérationToolStripMenuItem})
        Me.AnnulationToolStripMenuItem.Name = "AnnulationToolStripMenuItem"
        Me.AnnulationToolStripMenuItem.Size = New System.Drawing.Size(61, 23)
        Me.AnnulationToolStripMenuItem.Text = "Annuler"
        '
        'AnnulerDernièreOpérationToolStripMenuItem
        '
        Me.AnnulerDernièreOpérationToolStripMenuItem.Name = "AnnulerDernièreOpérationToolStripMenuItem"
        Me.AnnulerDernièreOpérationToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.AnnulerDernièreOpérationToolStripMenuItem.Text = "Annuler dernière opération"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.RechercherremplacerSurUneColonneToolStripMenuItem, Me.TravailSurLaLettreDeNationalitéToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(50, 23)
        Me.ToolStripMenuItem1.Text = "Outils"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Enabled = False
        Me.ToolStripMenuItem2.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(290, 22)
        Me.ToolStripMenuItem2.Text = "Annuler dernière importation"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(290, 22)
        Me.ToolStripMenuItem3.Text = "Vider totalement la liste"
        '
        'RechercherremplacerSurUneColonneToolStripMenuItem
        '
        Me.RechercherremplacerSurUneColonneToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColonneClassesToolStripMenuItem, Me.ColonneCatégoriesToolStripMenuItem, Me.ColonneClubsToolStripMenuItem})
        Me.RechercherremplacerSurUneColonneToolStripMenuItem.Name = "RechercherremplacerSurUneColonneToolStripMenuItem"
        Me.RechercherremplacerSurUneColonneToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.RechercherremplacerSurUneColonneToolStripMenuItem.Text = "Rechercher et remplacer sur une colonne"
        '
        'ColonneClassesToolStripMenuItem
        '
        Me.ColonneClassesToolStripMenuItem.Name = "ColonneClassesToolStripMenuItem"
        Me.ColonneClassesToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ColonneClassesToolStripMenuItem.Text = "Colonne Classe"
        '
        'ColonneCatégoriesToolStripMenuItem
        '
        Me.ColonneCatégoriesToolStripMenuItem.Name = "ColonneCatégoriesToolStripMenuItem"
        Me.ColonneCatégoriesToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ColonneCatégoriesToolStripMenuItem.Text = "Colonne Catégorie"
        '
        'ColonneClubsToolStripMenuItem
        '
        Me.ColonneClubsToolStripMenuItem.Name = "ColonneClubsToolStripMenuItem"
        Me.ColonneClubsToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ColonneClubsToolStripMenuItem.Text = "Colonne Club"
        '
        'TravailSurLaLettreDeNationalitéToolStripMenuItem
        '
        Me.TravailSurLaLettreDeNationalitéToolStripMenuItem.Name = "TravailSurLaLettreDeNationalitéToolStripMenuItem"
        Me.TravailSurLaLettreDeNationalitéToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.TravailSurLaLettreDeNationalitéToolStripMenuItem.Text = "Travail sur la lettre de nationalité"
        Me.TravailSurLaLettreDeNationalitéToolStripMenuItem.Visible = False
        '
        'PlacesDeDépartToolStripMenuItem
        '
        Me.PlacesDeDépartToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TirerAuSortToolStripMenuItem, Me.EffacerToolStripMenuItem})
        Me.PlacesDeDépartToolStripMenuItem.Name = "PlacesDeDépartToolStripMenuItem"
        Me.PlacesDeDépartToolStripMenuItem.Size = New System.Drawing.Size(105, 23)
        Me.PlacesDeDépartToolStripMenuItem.Text = "Places de départ"
        Me.PlacesDeDépartToolStripMenuItem.ToolTipText = "Tirage au sort"
        '
        'TirerAuSortToolStripMenuItem
        '
        Me.TirerAuSortToolStripMenuItem.Name = "TirerAuSortToolStripMenuItem"
        Me.TirerAuSortToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.TirerAuSortToolStripMenuItem.Text = "Tirer au sort"
        '
        'EffacerToolStripMenuItem
        '
        Me.EffacerToolStripMenuItem.Name = "EffacerToolStripMenuItem"
        Me.EffacerToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.EffacerToolStripMenuItem.Text = "Effacer le tirage au sort"
        '
        'TSBenregistrer
        '
        Me.TSBenregistrer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBenregistrer.Image = CType(resources.GetObject("TSBenregistrer.Image"), System.Drawing.Image)
        Me.TSBenregistrer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBenregistrer.Name = "TSBenregistrer"
        Me.TSBenregistrer.Size = New System.Drawing.Size(23, 20)
        Me.TSBenregistrer.Text = "Enregistrer"
        '
        'TSMretour
        '
        Me.TSMretour.AutoToolTip = True
        Me.TSMretour.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSMretour.Image = CType(resources.GetObject("TSMretour.Image"), System.Drawing.Image)
        Me.TSMretour.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSMretour.Name = "TSMretour"
        Me.TSMretour.Size = New System.Drawing.Size(28, 23)
        Me.TSMretour.Text = "Continuer"
        Me.TSMretour.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.TSMretour.ToolTipText = "Retour menu principal"
        '
        'TSBimprimer
        '
        Me.TSBimprimer.AutoToolTip = True
        Me.TSBimprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBimprimer.Image = CType(resources.GetObject("TSBimprimer.Image"), System.Drawing.Image)
        Me.TSBimprimer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBimprimer.Name = "TSBimprimer"
        Me.TSBimprimer.Size = New System.Drawing.Size(28, 23)
        Me.TSBimprimer.Text = "Imprimer"
        Me.TSBimprimer.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.TSBimprimer.ToolTipText = "Imprimer la liste affichée"
        '
        'Lblnombrenoms
        '
        Me.Lblnombrenoms.AutoSize = True
        Me.Lblnombrenoms.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblnombrenoms.Location = New System.Drawing.Point(415, -4)
        Me.Lblnombrenoms.Name = "Lblnombrenoms"
        Me.Lblnombrenoms.Size = New System.Drawing.Size(51, 15)
        Me.Lblnombrenoms.TabIndex = 34
        Me.Lblnombrenoms.Text = "Label7"
        '
        'TextBox1
        '
        Me.TextBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.TextBox1.Location = New System.Drawing.Point(16, 45)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(150, 21)
        Me.TextBox1.TabIndex = 1
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(181, 45)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(87, 21)
        Me.TextBox2.TabIndex = 2
        '
        'ComboBox1
        '
        Me.ComboBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ComboBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(353, 45)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(70, 23)
        Me.ComboBox1.Sorted = True
        Me.ComboBox1.TabIndex = 4
        '
        'ComboBox3
        '
        Me.ComboBox3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ComboBox3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(484, 44)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(149, 23)
        Me.ComboBox3.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(35, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(34, 15)
        Me.Label7.TabIndex = 41
        Me.Label7.Text = "Nom"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(192, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(51, 15)
        Me.Label8.TabIndex = 42
        Me.Label8.Text = "Prénom"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(360, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(60, 15)
        Me.Label10.TabIndex = 44
        Me.Label10.Text = "Categorie"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(432, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 15)
        Me.Label11.TabIndex = 45
        Me.Label11.Text = "N° char"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(292, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 15)
        Me.Label9.TabIndex = 46
        Me.Label9.Text = "Classe"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(530, 22)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(32, 15)
        Me.Label12.TabIndex = 47
        Me.Label12.Text = "Club"
        '
        'ComboBox4
        '
        Me.ComboBox4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ComboBox4.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Location = New System.Drawing.Point(281, 45)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(65, 23)
        Me.ComboBox4.TabIndex = 3
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(429, 46)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(49, 21)
        Me.TextBox3.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.TextBox3, "Ne peut contenir que des lettres et des chiffres")
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(639, 43)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(65, 23)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Inscrire"
        Me.ToolTip1.SetToolTip(Me.Button1, "Ajouter les données de la ligne à la liste d'inscrits")
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(242, 282)
        Me.ProgressBar1.Maximum = 1000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(407, 22)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 54
        Me.ProgressBar1.Visible = False
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(431, -1)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox1.Size = New System.Drawing.Size(120, 56)
        Me.ListBox1.TabIndex = 57
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(611, 0)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox2.Size = New System.Drawing.Size(120, 56)
        Me.ListBox2.TabIndex = 58
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(612, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 15)
        Me.Label1.TabIndex = 61
        Me.Label1.Text = "Label1"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(710, 42)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(65, 23)
        Me.Button8.TabIndex = 8
        Me.Button8.Text = "Chercher"
        Me.ToolTip1.SetToolTip(Me.Button8, "Chercher dans la liste les inscrits correspondant aux critères entrés sur la lign" & _
                "e d'inscription")
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(781, 42)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(65, 23)
        Me.Button9.TabIndex = 9
        Me.Button9.Text = "Vider ligne"
        Me.ToolTip1.SetToolTip(Me.Button9, "Vider la ligne d'inscription sans enregistrer")
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.Button9)
        Me.GroupBox1.Controls.Add(Me.ComboBox3)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Button8)
        Me.GroupBox1.Controls.Add(Me.TextBox3)
        Me.GroupBox1.Controls.Add(Me.ComboBox4)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Lblnombrenoms)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(16, 62)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(865, 73)
        Me.GroupBox1.TabIndex = 64
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Gérer les inscriptions"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Cornsilk
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(289, 213)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 18)
        Me.Label2.TabIndex = 65
        Me.Label2.Text = "Label2"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Cornsilk
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(208, 245)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 18)
        Me.Label3.TabIndex = 66
        Me.Label3.Text = "Label3"
        Me.Label3.Visible = False
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.Filter = "Fichiers WindPointage (*.wpf) |*.wpf"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.ForeColor = System.Drawing.SystemColors.Desktop
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.Tag = "tag"
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "WindPointage"
        '
        'OpenFileDialog4
        '
        Me.OpenFileDialog4.Filter = "Fichiers avec séparateur ""tabulation"" (*.txt) |*.txt|Fichiers avec séparateur ""poi" & _
            "nt virgule"" (*.csv) |*.csv"
        '
        'SaveFileDialog3
        '
        Me.SaveFileDialog3.Filter = "Fichiers avec séparateur ""tabulation"" (*.txt) |*.txt|Fichiers avec séparateur ""poi" & _
            "nt virgule"" (*.csv) |*.csv"
        '
        'OpenFileDialog5
        '
        Me.OpenFileDialog5.Filter = "Fichiers OpenOffice Calc (*.ods) |*.ods"
        '
        'SaveFileDialog4
        '
        Me.SaveFileDialog4.DefaultExt = "xls"
        Me.SaveFileDialog4.Filter = "Fichier Excel *.xls |*.xls"
        '
        'SaveFileDialog5
        '
        Me.SaveFileDialog5.DefaultExt = "ods"
        Me.SaveFileDialog5.Filter = "Fichier OpenOffice Calc *.ods |*.ods"
        '
        'Inscriptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(905, 664)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.Menufichiers)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.DataGridView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.Menufichiers
        Me.MinimizeBox = False
        Me.Name = "Inscriptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inscriptions - WindPointage"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Cxtmnudatagrid1.ResumeLayout(False)
        Me.Menufichiers.ResumeLayout(False)
        Me.Menufichiers.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
