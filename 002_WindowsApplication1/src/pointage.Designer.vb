<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pointage
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pointage))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DataGridView3 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ctextmnulistemontante = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModifierLeNuméroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SimulateurToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SimulerunnuméroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SimulationcontinueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Simulation200numérosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindesimulationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImporterUneListeDinscritsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.FormatXlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FormatTxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PersonnaliserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TouchesDuPavéNumériqueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnulationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupprimerLaDernièreEntréeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSBenregistrer = New System.Windows.Forms.ToolStripButton()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Ctextmnulistemontante.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(62, 506)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.Red
        Me.TextBox1.Location = New System.Drawing.Point(122, 503)
        Me.TextBox1.MaxLength = 6
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(66, 24)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(194, 505)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(152, 23)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Valider"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.Azure
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridView1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(510, 37)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(366, 526)
        Me.DataGridView1.StandardTab = True
        Me.DataGridView1.TabIndex = 7
        Me.DataGridView1.Text = "DataGridView1"
        '
        'DataGridView3
        '
        Me.DataGridView3.AllowUserToAddRows = False
        Me.DataGridView3.AllowUserToDeleteRows = False
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.Azure
        Me.DataGridView3.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle12
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridView3.ColumnHeadersVisible = False
        Me.DataGridView3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        Me.DataGridView3.Location = New System.Drawing.Point(38, 56)
        Me.DataGridView3.MultiSelect = False
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.ReadOnly = True
        Me.DataGridView3.RowHeadersVisible = False
        Me.DataGridView3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView3.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView3.Size = New System.Drawing.Size(365, 443)
        Me.DataGridView3.StandardTab = True
        Me.DataGridView3.TabIndex = 3
        Me.DataGridView3.Text = "DataGridView3"
        '
        'Column1
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle11
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column2
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column2.HeaderText = "Column2"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        '
        'Ctextmnulistemontante
        '
        Me.Ctextmnulistemontante.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ModifierLeNuméroToolStripMenuItem})
        Me.Ctextmnulistemontante.Name = "Ctextmnulistemontante"
        Me.Ctextmnulistemontante.Size = New System.Drawing.Size(188, 70)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(187, 22)
        Me.ToolStripMenuItem1.Text = "Insérer au dessus"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(187, 22)
        Me.ToolStripMenuItem2.Text = "Supprimer le numéro"
        '
        'ModifierLeNuméroToolStripMenuItem
        '
        Me.ModifierLeNuméroToolStripMenuItem.Name = "ModifierLeNuméroToolStripMenuItem"
        Me.ModifierLeNuméroToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.ModifierLeNuméroToolStripMenuItem.Text = "Remplacer le numéro"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(231, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Classe(s):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(306, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Label3"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(58, 37)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Manche n° :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(143, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(55, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Label5"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(412, 527)
        Me.TextBox7.MaxLength = 1
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(23, 20)
        Me.TextBox7.TabIndex = 5
        Me.TextBox7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(312, 531)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Lettre par défaut"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Red
        Me.Button1.Location = New System.Drawing.Point(404, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(119, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Fin de la manche"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(424, 442)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Label6"
        Me.Label6.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SimulateurToolStripMenuItem, Me.ImportationToolStripMenuItem, Me.PersonnaliserToolStripMenuItem, Me.AnnulationToolStripMenuItem, Me.OptionToolStripMenuItem, Me.TSBenregistrer})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(917, 27)
        Me.MenuStrip1.TabIndex = 95
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'SimulateurToolStripMenuItem
        '
        Me.SimulateurToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SimulerunnuméroToolStripMenuItem, Me.SimulationcontinueToolStripMenuItem, Me.Simulation200numérosToolStripMenuItem, Me.FindesimulationToolStripMenuItem})
        Me.SimulateurToolStripMenuItem.Name = "SimulateurToolStripMenuItem"
        Me.SimulateurToolStripMenuItem.Size = New System.Drawing.Size(76, 23)
        Me.SimulateurToolStripMenuItem.Text = "Simulateur"
        '
        'SimulerunnuméroToolStripMenuItem
        '
        Me.SimulerunnuméroToolStripMenuItem.Name = "SimulerunnuméroToolStripMenuItem"
        Me.SimulerunnuméroToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.SimulerunnuméroToolStripMenuItem.Text = "Simuler un numéro"
        '
        'SimulationcontinueToolStripMenuItem
        '
        Me.SimulationcontinueToolStripMenuItem.Name = "SimulationcontinueToolStripMenuItem"
        Me.SimulationcontinueToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.SimulationcontinueToolStripMenuItem.Text = "Simulation continue"
        '
        'Simulation200numérosToolStripMenuItem
        '
        Me.Simulation200numérosToolStripMenuItem.Name = "Simulation200numérosToolStripMenuItem"
        Me.Simulation200numérosToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.Simulation200numérosToolStripMenuItem.Text = "Simulation 200 numéros"
        '
        'FindesimulationToolStripMenuItem
        '
        Me.FindesimulationToolStripMenuItem.Name = "FindesimulationToolStripMenuItem"
        Me.FindesimulationToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.FindesimulationToolStripMenuItem.Text = "Fin de simulation"
        '
        'ImportationToolStripMenuItem
        '
        Me.ImportationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImporterUneListeDinscritsToolStripMenuItem})
        Me.ImportationToolStripMenuItem.Name = "ImportationToolStripMenuItem"
        Me.ImportationToolStripMenuItem.Size = New System.Drawing.Size(65, 23)
        Me.ImportationToolStripMenuItem.Text = "Importer"
        '
        'ImporterUneListeDinscritsToolStripMenuItem
        '
        Me.ImporterUneListeDinscritsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1, Me.ToolStripSeparator1, Me.FormatXlsToolStripMenuItem, Me.FormatTxtToolStripMenuItem})
        Me.ImporterUneListeDinscritsToolStripMenuItem.Name = "ImporterUneListeDinscritsToolStripMenuItem"
        Me.ImporterUneListeDinscritsToolStripMenuItem.Size = New System.Drawing.Size(343, 22)
        Me.ImporterUneListeDinscritsToolStripMenuItem.Text = "Importer une liste d'inscrits (sur une seule colonne)"
        '
        'CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1
        '
        Me.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1.Name = "CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1"
        Me.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1.Size = New System.Drawing.Size(420, 22)
        Me.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1.Text = "Coller une colonne depuis un ""copier"" d'une application windows"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(417, 6)
        '
        'FormatXlsToolStripMenuItem
        '
        Me.FormatXlsToolStripMenuItem.Name = "FormatXlsToolStripMenuItem"
        Me.FormatXlsToolStripMenuItem.Size = New System.Drawing.Size(420, 22)
        Me.FormatXlsToolStripMenuItem.Text = "Format xls"
        '
        'FormatTxtToolStripMenuItem
        '
        Me.FormatTxtToolStripMenuItem.Name = "FormatTxtToolStripMenuItem"
        Me.FormatTxtToolStripMenuItem.Size = New System.Drawing.Size(420, 22)
        Me.FormatTxtToolStripMenuItem.Text = "Format txt"
        '
        'PersonnaliserToolStripMenuItem
        '
        Me.PersonnaliserToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TouchesDuPavéNumériqueToolStripMenuItem})
        Me.PersonnaliserToolStripMenuItem.Name = "PersonnaliserToolStripMenuItem"
        Me.PersonnaliserToolStripMenuItem.Size = New System.Drawing.Size(89, 23)
        Me.PersonnaliserToolStripMenuItem.Text = "Personnaliser"
        '
        'TouchesDuPavéNumériqueToolStripMenuItem
        '
        Me.TouchesDuPavéNumériqueToolStripMenuItem.Name = "TouchesDuPavéNumériqueToolStripMenuItem"
        Me.TouchesDuPavéNumériqueToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.TouchesDuPavéNumériqueToolStripMenuItem.Text = "Touches du pavé numérique"
        '
        'AnnulationToolStripMenuItem
        '
        Me.AnnulationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SupprimerLaDernièreEntréeToolStripMenuItem})
        Me.AnnulationToolStripMenuItem.Name = "AnnulationToolStripMenuItem"
        Me.AnnulationToolStripMenuItem.Size = New System.Drawing.Size(61, 23)
        Me.AnnulationToolStripMenuItem.Text = "Annuler"
        '
        'SupprimerLaDernièreEntréeToolStripMenuItem
        '
        Me.SupprimerLaDernièreEntréeToolStripMenuItem.Name = "SupprimerLaDernièreEntréeToolStripMenuItem"
        Me.SupprimerLaDernièreEntréeToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.SupprimerLaDernièreEntréeToolStripMenuItem.Text = "Supprimer la dernière entrée (Ctrl+z)"
        '
        'OptionToolStripMenuItem
        '
        Me.OptionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem})
        Me.OptionToolStripMenuItem.Name = "OptionToolStripMenuItem"
        Me.OptionToolStripMenuItem.Size = New System.Drawing.Size(61, 23)
        Me.OptionToolStripMenuItem.Text = "Options"
        '
        'AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem
        '
        Me.AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem.Name = "AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem"
        Me.AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem.Size = New System.Drawing.Size(372, 22)
        Me.AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem.Text = "Afficher la liste des inscrits pour les pointer avec la souris"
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
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(415, 406)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 6
        Me.Button4.Text = "Chrono"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(23, 531)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(253, 13)
        Me.Label7.TabIndex = 96
        Me.Label7.Text = "Presser ""Espace"" avant de saisir le premier passage"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(609, 5)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(163, 16)
        Me.Label8.TabIndex = 97
        Me.Label8.Text = "Classement de la manche"
        '
        'pointage
        '
        Me.AcceptButton = Me.Button3
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(917, 564)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.DataGridView3)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.TextBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimizeBox = False
        Me.Name = "pointage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pointage manche - WindPointage"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Ctextmnulistemontante.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Ctextmnulistemontante As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SimulateurToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SimulerunnuméroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SimulationcontinueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Simulation200numérosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindesimulationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PersonnaliserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TouchesDuPavéNumériqueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents AnnulationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SupprimerLaDernièreEntréeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents OptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSBenregistrer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImportationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImporterUneListeDinscritsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormatXlsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormatTxtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ModifierLeNuméroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
