Partial Class feuillede100
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(feuillede100))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InséreraudessusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AudessusduNToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AudessousduNToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SupprimerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ChercherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StopperLaRechercheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RemplacerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LenuméroséléctionnéToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CenumérodanstoutelamancheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CenumérodanstoutelacourseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.DisqualifierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CeCharPourCetteMancheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CeCharPourTouteLesManchesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Button6 = New System.Windows.Forms.Button
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button8 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ChercherToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.AnnulationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AnnulerDernièreOpérationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.FichierTXTToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopierDansLePressePapierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.FichierTXTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ExporterVerExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VersFichierOpenOfficeCalcToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TSBenregistrer = New System.Windows.Forms.ToolStripButton
        Me.TSMretour = New System.Windows.Forms.ToolStripMenuItem
        Me.Button5 = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Button9 = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Button7 = New System.Windows.Forms.Button
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridView1.Location = New System.Drawing.Point(46, 55)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView1.Size = New System.Drawing.Size(627, 582)
        Me.DataGridView1.TabIndex = 0
        Me.DataGridView1.Text = "DataGridView1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(289, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Label1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(43, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Label2"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(786, 38)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(48, 32)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = ">"
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(732, 38)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(48, 32)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "<"
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(732, 118)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(48, 32)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "<"
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Location = New System.Drawing.Point(786, 118)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(48, 32)
        Me.Button4.TabIndex = 6
        Me.Button4.Text = ">"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InséreraudessusToolStripMenuItem, Me.SupprimerToolStripMenuItem, Me.ChercherToolStripMenuItem, Me.StopperLaRechercheToolStripMenuItem, Me.RemplacerToolStripMenuItem, Me.ToolStripSeparator4, Me.DisqualifierToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(183, 142)
        '
        'InséreraudessusToolStripMenuItem
        '
        Me.InséreraudessusToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AudessusduNToolStripMenuItem, Me.AudessousduNToolStripMenuItem})
        Me.InséreraudessusToolStripMenuItem.Name = "InséreraudessusToolStripMenuItem"
        Me.InséreraudessusToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.InséreraudessusToolStripMenuItem.Text = "Insérer "
        '
        'AudessusduNToolStripMenuItem
        '
        Me.AudessusduNToolStripMenuItem.Name = "AudessusduNToolStripMenuItem"
        Me.AudessusduNToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.AudessusduNToolStripMenuItem.Text = "Au-dessus du n°"
        '
        'AudessousduNToolStripMenuItem
        '
        Me.AudessousduNToolStripMenuItem.Name = "AudessousduNToolStripMenuItem"
        Me.AudessousduNToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.AudessousduNToolStripMenuItem.Text = "Au-dessous du n°"
        '
        'SupprimerToolStripMenuItem
        '
        Me.SupprimerToolStripMenuItem.Name = "SupprimerToolStripMenuItem"
        Me.SupprimerToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.SupprimerToolStripMenuItem.Text = "Supprimer"
        '
        'ChercherToolStripMenuItem
        '
        Me.ChercherToolStripMenuItem.Name = "ChercherToolStripMenuItem"
        Me.ChercherToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ChercherToolStripMenuItem.Text = "Chercher"
        '
        'StopperLaRechercheToolStripMenuItem
        '
        Me.StopperLaRechercheToolStripMenuItem.Name = "StopperLaRechercheToolStripMenuItem"
        Me.StopperLaRechercheToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.StopperLaRechercheToolStripMenuItem.Text = "Arrêter la recherche"
        '
        'RemplacerToolStripMenuItem
        '
        Me.RemplacerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LenuméroséléctionnéToolStripMenuItem, Me.CenumérodanstoutelamancheToolStripMenuItem, Me.CenumérodanstoutelacourseToolStripMenuItem})
        Me.RemplacerToolStripMenuItem.Name = "RemplacerToolStripMenuItem"
        Me.RemplacerToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.RemplacerToolStripMenuItem.Text = "Remplacer"
        '
        'LenuméroséléctionnéToolStripMenuItem
        '
        Me.LenuméroséléctionnéToolStripMenuItem.Name = "LenuméroséléctionnéToolStripMenuItem"
        Me.LenuméroséléctionnéToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.LenuméroséléctionnéToolStripMenuItem.Text = "Le numéro sélectionné seulement"
        '
        'CenumérodanstoutelamancheToolStripMenuItem
        '
        Me.CenumérodanstoutelamancheToolStripMenuItem.Name = "CenumérodanstoutelamancheToolStripMenuItem"
        Me.CenumérodanstoutelamancheToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.CenumérodanstoutelamancheToolStripMenuItem.Text = "Ce numéro dans toute la manche"
        '
        'CenumérodanstoutelacourseToolStripMenuItem
        '
        Me.CenumérodanstoutelacourseToolStripMenuItem.Name = "CenumérodanstoutelacourseToolStripMenuItem"
        Me.CenumérodanstoutelacourseToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.CenumérodanstoutelacourseToolStripMenuItem.Text = "Ce numéro dans toute la course"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(179, 6)
        '
        'DisqualifierToolStripMenuItem
        '
        Me.DisqualifierToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CeCharPourCetteMancheToolStripMenuItem, Me.CeCharPourTouteLesManchesToolStripMenuItem})
        Me.DisqualifierToolStripMenuItem.Name = "DisqualifierToolStripMenuItem"
        Me.DisqualifierToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.DisqualifierToolStripMenuItem.Text = "Disqualifier"
        '
        'CeCharPourCetteMancheToolStripMenuItem
        '
        Me.CeCharPourCetteMancheToolStripMenuItem.Name = "CeCharPourCetteMancheToolStripMenuItem"
        Me.CeCharPourCetteMancheToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.CeCharPourCetteMancheToolStripMenuItem.Text = "Ce char pour cette manche"
        '
        'CeCharPourTouteLesManchesToolStripMenuItem
        '
        Me.CeCharPourTouteLesManchesToolStripMenuItem.Name = "CeCharPourTouteLesManchesToolStripMenuItem"
        Me.CeCharPourTouteLesManchesToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.CeCharPourTouteLesManchesToolStripMenuItem.Text = "Ce char pour toutes les manches"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(720, 366)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(101, 25)
        Me.Button6.TabIndex = 10
        Me.Button6.Text = "Rechercher"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(733, 194)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(115, 17)
        Me.CheckBox1.TabIndex = 16
        Me.CheckBox1.Text = "Surligner le premier"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(20, 14)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(46, 17)
        Me.RadioButton1.TabIndex = 17
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Vide"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(20, 37)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(103, 17)
        Me.RadioButton2.TabIndex = 18
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Nombre de tours"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(20, 60)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(52, 17)
        Me.RadioButton3.TabIndex = 19
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "Place"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(720, 229)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(140, 84)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Colonne info"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(732, 332)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(16, 15)
        Me.Button8.TabIndex = 22
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(754, 332)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 13)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Contrôle de l'arrivée"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChercherToolStripMenuItem1})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(123, 26)
        '
        'ChercherToolStripMenuItem1
        '
        Me.ChercherToolStripMenuItem1.Name = "ChercherToolStripMenuItem1"
        Me.ChercherToolStripMenuItem1.Size = New System.Drawing.Size(122, 22)
        Me.ChercherToolStripMenuItem1.Text = "Chercher"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnnulationToolStripMenuItem, Me.ImportToolStripMenuItem, Me.ExportToolStripMenuItem, Me.TSBenregistrer, Me.TSMretour})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(876, 27)
        Me.MenuStrip1.TabIndex = 24
        Me.MenuStrip1.Text = "MenuStrip1"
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
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem, Me.ToolStripSeparator3, Me.FichierTXTToolStripMenuItem1})
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(65, 23)
        Me.ImportToolStripMenuItem.Text = "Importer"
        '
        'CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem
        '
        Me.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem.Name = "CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem"
        Me.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem.Size = New System.Drawing.Size(423, 22)
        Me.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem.Text = "Coller une colonne depuis un ""copier"" d'une application windows "
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(420, 6)
        '
        'FichierTXTToolStripMenuItem1
        '
        Me.FichierTXTToolStripMenuItem1.Name = "FichierTXTToolStripMenuItem1"
        Me.FichierTXTToolStripMenuItem1.Size = New System.Drawing.Size(423, 22)
        Me.FichierTXTToolStripMenuItem1.Text = "fichier txt (données en une seule colonne)"
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopierDansLePressePapierToolStripMenuItem, Me.ToolStripSeparator1, Me.FichierTXTToolStripMenuItem, Me.ToolStripSeparator2, Me.ExporterVerExcelToolStripMenuItem, Me.VersFichierOpenOfficeCalcToolStripMenuItem})
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(62, 23)
        Me.ExportToolStripMenuItem.Text = "Exporter"
        '
        'CopierDansLePressePapierToolStripMenuItem
        '
        Me.CopierDansLePressePapierToolStripMenuItem.Name = "CopierDansLePressePapierToolStripMenuItem"
        Me.CopierDansLePressePapierToolStripMenuItem.Size = New System.Drawing.Size(392, 22)
        Me.CopierDansLePressePapierToolStripMenuItem.Text = "Copier dans le presse papier (données en une seule colonne)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(389, 6)
        '
        'FichierTXTToolStripMenuItem
        '
        Me.FichierTXTToolStripMenuItem.Name = "FichierTXTToolStripMenuItem"
        Me.FichierTXTToolStripMenuItem.Size = New System.Drawing.Size(392, 22)
        Me.FichierTXTToolStripMenuItem.Text = "vers fichier txt (données en une seule colonne)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(389, 6)
        '
        'ExporterVerExcelToolStripMenuItem
        '
        Me.ExporterVerExcelToolStripMenuItem.Name = "ExporterVerExcelToolStripMenuItem"
        Me.ExporterVerExcelToolStripMenuItem.Size = New System.Drawing.Size(392, 22)
        Me.ExporterVerExcelToolStripMenuItem.Text = "vers fichier Excel (avec mise en page)"
        '
        'VersFichierOpenOfficeCalcToolStripMenuItem
        '
        Me.VersFichierOpenOfficeCalcToolStripMenuItem.Name = "VersFichierOpenOfficeCalcToolStripMenuItem"
        Me.VersFichierOpenOfficeCalcToolStripMenuItem.Size = New System.Drawing.Size(392, 22)
        Me.VersFichierOpenOfficeCalcToolStripMenuItem.Text = "vers fichier Open Office Calc (avec mise en page)"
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
        Me.TSMretour.Text = "Imprimer"
        Me.TSMretour.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.TSMretour.ToolTipText = "Retour menu principal"
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Button5.Location = New System.Drawing.Point(840, 38)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(24, 32)
        Me.Button5.TabIndex = 25
        Me.Button5.Text = "|"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(758, 73)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(39, 13)
        Me.Label6.TabIndex = 27
        Me.Label6.Text = "Label6"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(758, 153)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "Label7"
        '
        'Button9
        '
        Me.Button9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Button9.Location = New System.Drawing.Point(702, 38)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(24, 32)
        Me.Button9.TabIndex = 29
        Me.Button9.Text = "|"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(691, 20)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(185, 66)
        Me.GroupBox2.TabIndex = 30
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Pages"
        '
        'GroupBox3
        '
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(691, 100)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(185, 66)
        Me.GroupBox3.TabIndex = 31
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Manches"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(720, 397)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(101, 23)
        Me.Button7.TabIndex = 32
        Me.Button7.Text = "Stop recherche"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'feuillede100
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(876, 640)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "feuillede100"
        Me.ShowInTaskbar = False
        Me.Text = "Correction des feuilles de 100 - WindPointage"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
