<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class resultats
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
    'Ne la modifiez pas à l'aide de l'éditeur de codes.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(resultats))
        Me.DataGridViewResultats = New System.Windows.Forms.DataGridView()
        Me.LabelCateg = New System.Windows.Forms.Label()
        Me.LabelClasse = New System.Windows.Forms.Label()
        Me.ListBoxCateg = New System.Windows.Forms.ListBox()
        Me.ListBoxClasses = New System.Windows.Forms.ListBox()
        Me.LabelNbChars = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.RadioButtonIndiv = New System.Windows.Forms.RadioButton()
        Me.RadioButtonEquipe = New System.Windows.Forms.RadioButton()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelGroupe = New System.Windows.Forms.Label()
        Me.RadioButtonGeneral = New System.Windows.Forms.RadioButton()
        Me.GroupBoxManches = New System.Windows.Forms.GroupBox()
        Me.GroupBoxIndOuEqu = New System.Windows.Forms.GroupBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ExporterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopierLaListeDansLePressePapierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CréerFichierExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PageWebToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VersFichierTXTséparateurTabulationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CréerUnNouveauFichierWindPointageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSBimprimer = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMretour = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.SaveFileDialog2 = New System.Windows.Forms.SaveFileDialog()
        Me.SaveFileDialog3 = New System.Windows.Forms.SaveFileDialog()
        Me.SaveFileDialog4 = New System.Windows.Forms.SaveFileDialog()
        Me.ListBoxGroupes = New System.Windows.Forms.ListBox()
        Me.GroupBoxTypeDeComptage = New System.Windows.Forms.GroupBox()
        Me.RadioButtonAutres = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBlokart = New System.Windows.Forms.RadioButton()
        Me.RadioButtonMini4 = New System.Windows.Forms.RadioButton()
        Me.Proclamer = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.DataGridViewResultats, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxManches.SuspendLayout()
        Me.GroupBoxIndOuEqu.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBoxTypeDeComptage.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewResultats
        '
        Me.DataGridViewResultats.AllowUserToAddRows = False
        Me.DataGridViewResultats.AllowUserToDeleteRows = False
        Me.DataGridViewResultats.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SunkenHorizontal
        Me.DataGridViewResultats.Location = New System.Drawing.Point(12, 106)
        Me.DataGridViewResultats.Name = "DataGridViewResultats"
        Me.DataGridViewResultats.ReadOnly = True
        Me.DataGridViewResultats.RowHeadersVisible = False
        Me.DataGridViewResultats.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridViewResultats.Size = New System.Drawing.Size(816, 612)
        Me.DataGridViewResultats.TabIndex = 0
        Me.DataGridViewResultats.Text = "DataGridViewResultats"
        '
        'LabelCateg
        '
        Me.LabelCateg.AutoSize = True
        Me.LabelCateg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCateg.Location = New System.Drawing.Point(135, 42)
        Me.LabelCateg.Name = "LabelCateg"
        Me.LabelCateg.Size = New System.Drawing.Size(88, 16)
        Me.LabelCateg.TabIndex = 0
        Me.LabelCateg.Text = "LabelCateg"
        Me.ToolTip1.SetToolTip(Me.LabelCateg, "Catégorie(s) sélectionnée(s)")
        '
        'LabelClasse
        '
        Me.LabelClasse.AutoSize = True
        Me.LabelClasse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelClasse.Location = New System.Drawing.Point(318, 10)
        Me.LabelClasse.Name = "LabelClasse"
        Me.LabelClasse.Size = New System.Drawing.Size(95, 16)
        Me.LabelClasse.TabIndex = 0
        Me.LabelClasse.Text = "LabelClasse"
        Me.ToolTip1.SetToolTip(Me.LabelClasse, "Classe(s) sélectionnée(s)")
        '
        'ListBoxCateg
        '
        Me.ListBoxCateg.FormattingEnabled = True
        Me.ListBoxCateg.Location = New System.Drawing.Point(12, 36)
        Me.ListBoxCateg.Name = "ListBoxCateg"
        Me.ListBoxCateg.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxCateg.Size = New System.Drawing.Size(120, 56)
        Me.ListBoxCateg.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.ListBoxCateg, "Catégorie(s) affichée(s)")
        '
        'ListBoxClasses
        '
        Me.ListBoxClasses.FormattingEnabled = True
        Me.ListBoxClasses.Location = New System.Drawing.Point(321, 36)
        Me.ListBoxClasses.Name = "ListBoxClasses"
        Me.ListBoxClasses.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxClasses.Size = New System.Drawing.Size(120, 56)
        Me.ListBoxClasses.TabIndex = 2
        '
        'LabelNbChars
        '
        Me.LabelNbChars.AutoSize = True
        Me.LabelNbChars.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNbChars.Location = New System.Drawing.Point(135, 75)
        Me.LabelNbChars.Name = "LabelNbChars"
        Me.LabelNbChars.Size = New System.Drawing.Size(98, 15)
        Me.LabelNbChars.TabIndex = 0
        Me.LabelNbChars.Text = "LabelNbChars"
        Me.ToolTip1.SetToolTip(Me.LabelNbChars, "Nombre de pilotes dans la sélection de classe(s) et de catégorie(s) retenue(s)")
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(257, 275)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(394, 24)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 12
        Me.ProgressBar1.UseWaitCursor = True
        Me.ProgressBar1.Visible = False
        '
        'RadioButtonIndiv
        '
        Me.RadioButtonIndiv.AutoSize = True
        Me.RadioButtonIndiv.Checked = True
        Me.RadioButtonIndiv.Location = New System.Drawing.Point(22, 17)
        Me.RadioButtonIndiv.Name = "RadioButtonIndiv"
        Me.RadioButtonIndiv.Size = New System.Drawing.Size(69, 17)
        Me.RadioButtonIndiv.TabIndex = 3
        Me.RadioButtonIndiv.TabStop = True
        Me.RadioButtonIndiv.Text = "individuel"
        '
        'RadioButtonEquipe
        '
        Me.RadioButtonEquipe.AutoSize = True
        Me.RadioButtonEquipe.Location = New System.Drawing.Point(118, 17)
        Me.RadioButtonEquipe.Name = "RadioButtonEquipe"
        Me.RadioButtonEquipe.Size = New System.Drawing.Size(80, 17)
        Me.RadioButtonEquipe.TabIndex = 4
        Me.RadioButtonEquipe.Text = "par équipes"
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'LabelGroupe
        '
        Me.LabelGroupe.AutoSize = True
        Me.LabelGroupe.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelGroupe.Location = New System.Drawing.Point(511, 10)
        Me.LabelGroupe.Name = "LabelGroupe"
        Me.LabelGroupe.Size = New System.Drawing.Size(139, 16)
        Me.LabelGroupe.TabIndex = 28
        Me.LabelGroupe.Text = "Groupe de classes"
        Me.ToolTip1.SetToolTip(Me.LabelGroupe, "Classe(s) sélectionnée(s)")
        '
        'RadioButtonGeneral
        '
        Me.RadioButtonGeneral.AutoSize = True
        Me.RadioButtonGeneral.Checked = True
        Me.RadioButtonGeneral.Location = New System.Drawing.Point(8, 20)
        Me.RadioButtonGeneral.Name = "RadioButtonGeneral"
        Me.RadioButtonGeneral.Size = New System.Drawing.Size(60, 17)
        Me.RadioButtonGeneral.TabIndex = 13
        Me.RadioButtonGeneral.TabStop = True
        Me.RadioButtonGeneral.Text = "général"
        Me.RadioButtonGeneral.UseVisualStyleBackColor = True
        '
        'GroupBoxManches
        '
        Me.GroupBoxManches.Controls.Add(Me.RadioButtonGeneral)
        Me.GroupBoxManches.Location = New System.Drawing.Point(834, 106)
        Me.GroupBoxManches.Name = "GroupBoxManches"
        Me.GroupBoxManches.Size = New System.Drawing.Size(168, 292)
        Me.GroupBoxManches.TabIndex = 24
        Me.GroupBoxManches.TabStop = False
        Me.GroupBoxManches.Text = "Classement"
        '
        'GroupBoxIndOuEqu
        '
        Me.GroupBoxIndOuEqu.Controls.Add(Me.RadioButtonEquipe)
        Me.GroupBoxIndOuEqu.Controls.Add(Me.RadioButtonIndiv)
        Me.GroupBoxIndOuEqu.Location = New System.Drawing.Point(764, 64)
        Me.GroupBoxIndOuEqu.Name = "GroupBoxIndOuEqu"
        Me.GroupBoxIndOuEqu.Size = New System.Drawing.Size(236, 38)
        Me.GroupBoxIndOuEqu.TabIndex = 25
        Me.GroupBoxIndOuEqu.TabStop = False
        Me.GroupBoxIndOuEqu.Text = "Classement"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExporterToolStripMenuItem, Me.Proclamer, Me.TSBimprimer, Me.TSMretour})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1004, 24)
        Me.MenuStrip1.TabIndex = 27
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ExporterToolStripMenuItem
        '
        Me.ExporterToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopierLaListeDansLePressePapierToolStripMenuItem, Me.ToolStripSeparator1, Me.CréerFichierExcelToolStripMenuItem, Me.ToolStripMenuItem1, Me.ToolStripSeparator2, Me.PageWebToolStripMenuItem, Me.VersFichierTXTséparateurTabulationToolStripMenuItem, Me.ToolStripSeparator3, Me.CréerUnNouveauFichierWindPointageToolStripMenuItem})
        Me.ExporterToolStripMenuItem.Name = "ExporterToolStripMenuItem"
        Me.ExporterToolStripMenuItem.Size = New System.Drawing.Size(62, 20)
        Me.ExporterToolStripMenuItem.Text = "Exporter"
        '
        'CopierLaListeDansLePressePapierToolStripMenuItem
        '
        Me.CopierLaListeDansLePressePapierToolStripMenuItem.Name = "CopierLaListeDansLePressePapierToolStripMenuItem"
        Me.CopierLaListeDansLePressePapierToolStripMenuItem.Size = New System.Drawing.Size(418, 22)
        Me.CopierLaListeDansLePressePapierToolStripMenuItem.Text = "Copier la liste dans le presse papier"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(415, 6)
        '
        'CréerFichierExcelToolStripMenuItem
        '
        Me.CréerFichierExcelToolStripMenuItem.Name = "CréerFichierExcelToolStripMenuItem"
        Me.CréerFichierExcelToolStripMenuItem.Size = New System.Drawing.Size(418, 22)
        Me.CréerFichierExcelToolStripMenuItem.Text = "Créer un fichier Excel (.xls)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(418, 22)
        Me.ToolStripMenuItem1.Text = "Créer un fichier OpenOffice Calc (.ods)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(415, 6)
        '
        'PageWebToolStripMenuItem
        '
        Me.PageWebToolStripMenuItem.Name = "PageWebToolStripMenuItem"
        Me.PageWebToolStripMenuItem.Size = New System.Drawing.Size(418, 22)
        Me.PageWebToolStripMenuItem.Text = "Créer une page Web (.html)"
        '
        'VersFichierTXTséparateurTabulationToolStripMenuItem
        '
        Me.VersFichierTXTséparateurTabulationToolStripMenuItem.Name = "VersFichierTXTséparateurTabulationToolStripMenuItem"
        Me.VersFichierTXTséparateurTabulationToolStripMenuItem.Size = New System.Drawing.Size(418, 22)
        Me.VersFichierTXTséparateurTabulationToolStripMenuItem.Text = "Créer un fichier texte (.txt ou .csv) "
        Me.VersFichierTXTséparateurTabulationToolStripMenuItem.ToolTipText = "txt avec sépateur tabulation - csv avec séparateur point-virgule."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(415, 6)
        '
        'CréerUnNouveauFichierWindPointageToolStripMenuItem
        '
        Me.CréerUnNouveauFichierWindPointageToolStripMenuItem.Name = "CréerUnNouveauFichierWindPointageToolStripMenuItem"
        Me.CréerUnNouveauFichierWindPointageToolStripMenuItem.Size = New System.Drawing.Size(418, 22)
        Me.CréerUnNouveauFichierWindPointageToolStripMenuItem.Text = "Créer un nouveau fichier WindPointage limité aux pilotes affichés"
        '
        'TSBimprimer
        '
        Me.TSBimprimer.AutoToolTip = True
        Me.TSBimprimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBimprimer.Image = CType(resources.GetObject("TSBimprimer.Image"), System.Drawing.Image)
        Me.TSBimprimer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBimprimer.Name = "TSBimprimer"
        Me.TSBimprimer.Size = New System.Drawing.Size(28, 20)
        Me.TSBimprimer.Text = "Imprimer"
        Me.TSBimprimer.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.TSBimprimer.ToolTipText = "Imprimer la liste affichée"
        '
        'TSMretour
        '
        Me.TSMretour.AutoToolTip = True
        Me.TSMretour.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSMretour.Image = CType(resources.GetObject("TSMretour.Image"), System.Drawing.Image)
        Me.TSMretour.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSMretour.Name = "TSMretour"
        Me.TSMretour.Size = New System.Drawing.Size(28, 20)
        Me.TSMretour.Text = "Continuer"
        Me.TSMretour.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.TSMretour.ToolTipText = "Retour menu principal"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "html"
        Me.SaveFileDialog1.Filter = "fichier web *.html |*.html"
        '
        'SaveFileDialog2
        '
        Me.SaveFileDialog2.DefaultExt = "xls"
        Me.SaveFileDialog2.Filter = "fichier Excel *. xls |*.xls"
        '
        'SaveFileDialog3
        '
        Me.SaveFileDialog3.DefaultExt = "ods"
        Me.SaveFileDialog3.Filter = "fichier Calc *. ods |*.ods"
        '
        'SaveFileDialog4
        '
        Me.SaveFileDialog4.DefaultExt = "xml"
        Me.SaveFileDialog4.Filter = "fichier xml *. xml |*.xml"
        '
        'ListBoxGroupes
        '
        Me.ListBoxGroupes.FormattingEnabled = True
        Me.ListBoxGroupes.Location = New System.Drawing.Point(516, 36)
        Me.ListBoxGroupes.Name = "ListBoxGroupes"
        Me.ListBoxGroupes.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxGroupes.Size = New System.Drawing.Size(150, 56)
        Me.ListBoxGroupes.TabIndex = 29
        '
        'GroupBoxTypeDeComptage
        '
        Me.GroupBoxTypeDeComptage.Controls.Add(Me.RadioButtonAutres)
        Me.GroupBoxTypeDeComptage.Controls.Add(Me.RadioButtonBlokart)
        Me.GroupBoxTypeDeComptage.Controls.Add(Me.RadioButtonMini4)
        Me.GroupBoxTypeDeComptage.Location = New System.Drawing.Point(764, 28)
        Me.GroupBoxTypeDeComptage.Name = "GroupBoxTypeDeComptage"
        Me.GroupBoxTypeDeComptage.Size = New System.Drawing.Size(236, 38)
        Me.GroupBoxTypeDeComptage.TabIndex = 30
        Me.GroupBoxTypeDeComptage.TabStop = False
        Me.GroupBoxTypeDeComptage.Text = "Type de comptage"
        '
        'RadioButtonAutres
        '
        Me.RadioButtonAutres.AutoSize = True
        Me.RadioButtonAutres.Location = New System.Drawing.Point(150, 17)
        Me.RadioButtonAutres.Name = "RadioButtonAutres"
        Me.RadioButtonAutres.Size = New System.Drawing.Size(55, 17)
        Me.RadioButtonAutres.TabIndex = 33
        Me.RadioButtonAutres.Text = "Autres"
        Me.RadioButtonAutres.UseVisualStyleBackColor = True
        '
        'RadioButtonBlokart
        '
        Me.RadioButtonBlokart.AutoSize = True
        Me.RadioButtonBlokart.Location = New System.Drawing.Point(86, 17)
        Me.RadioButtonBlokart.Name = "RadioButtonBlokart"
        Me.RadioButtonBlokart.Size = New System.Drawing.Size(58, 17)
        Me.RadioButtonBlokart.TabIndex = 32
        Me.RadioButtonBlokart.Text = "Blokart"
        Me.RadioButtonBlokart.UseVisualStyleBackColor = True
        '
        'RadioButtonMini4
        '
        Me.RadioButtonMini4.AutoSize = True
        Me.RadioButtonMini4.Location = New System.Drawing.Point(22, 17)
        Me.RadioButtonMini4.Name = "RadioButtonMini4"
        Me.RadioButtonMini4.Size = New System.Drawing.Size(53, 17)
        Me.RadioButtonMini4.TabIndex = 31
        Me.RadioButtonMini4.TabStop = True
        Me.RadioButtonMini4.Text = "Mini 4"
        Me.RadioButtonMini4.UseVisualStyleBackColor = True
        '
        'Proclamer
        '
        Me.Proclamer.Name = "Proclamer"
        Me.Proclamer.Size = New System.Drawing.Size(73, 20)
        Me.Proclamer.Text = "Proclamer"
        '
        'resultats
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1004, 726)
        Me.Controls.Add(Me.GroupBoxTypeDeComptage)
        Me.Controls.Add(Me.ListBoxGroupes)
        Me.Controls.Add(Me.LabelGroupe)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.LabelNbChars)
        Me.Controls.Add(Me.ListBoxClasses)
        Me.Controls.Add(Me.ListBoxCateg)
        Me.Controls.Add(Me.LabelClasse)
        Me.Controls.Add(Me.LabelCateg)
        Me.Controls.Add(Me.DataGridViewResultats)
        Me.Controls.Add(Me.GroupBoxManches)
        Me.Controls.Add(Me.GroupBoxIndOuEqu)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimizeBox = False
        Me.Name = "resultats"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Résultats - WindPointage"
        CType(Me.DataGridViewResultats, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxManches.ResumeLayout(False)
        Me.GroupBoxManches.PerformLayout()
        Me.GroupBoxIndOuEqu.ResumeLayout(False)
        Me.GroupBoxIndOuEqu.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBoxTypeDeComptage.ResumeLayout(False)
        Me.GroupBoxTypeDeComptage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewResultats As System.Windows.Forms.DataGridView
    Friend WithEvents LabelCateg As System.Windows.Forms.Label
    Friend WithEvents LabelClasse As System.Windows.Forms.Label
    Friend WithEvents ListBoxCateg As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxClasses As System.Windows.Forms.ListBox
    Friend WithEvents LabelNbChars As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents RadioButtonIndiv As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonEquipe As System.Windows.Forms.RadioButton
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RadioButtonGeneral As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxManches As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxIndOuEqu As System.Windows.Forms.GroupBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ExporterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VersFichierTXTséparateurTabulationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopierLaListeDansLePressePapierToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PageWebToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveFileDialog2 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents CréerFichierExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog3 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SaveFileDialog4 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TSMretour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSBimprimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CréerUnNouveauFichierWindPointageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListBoxGroupes As System.Windows.Forms.ListBox
    Friend WithEvents LabelGroupe As System.Windows.Forms.Label
    Friend WithEvents GroupBoxTypeDeComptage As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonBlokart As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonMini4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAutres As System.Windows.Forms.RadioButton
    Friend WithEvents Proclamer As System.Windows.Forms.ToolStripMenuItem
End Class
