<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class principal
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(principal))
        Me.BoutonFicWP = New System.Windows.Forms.Button()
        Me.BoutonInscriptions = New System.Windows.Forms.Button()
        Me.BoutonPointage = New System.Windows.Forms.Button()
        Me.BoutonResultats = New System.Windows.Forms.Button()
        Me.BoutonQuitter = New System.Windows.Forms.Button()
        Me.BoutonGrouperClasses = New System.Windows.Forms.Button()
        Me.BoutonSupprManche = New System.Windows.Forms.Button()
        Me.BoutonFeuil100 = New System.Windows.Forms.Button()
        Me.BoutonPenalites = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BoutonPlacesDepart = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ÀProposToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PréférencesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PersonaliserLesTouchesDuPavéNumériqueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripComboBoxLangue = New System.Windows.Forms.ToolStripComboBox()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.ProgressBarprincipal = New System.Windows.Forms.ProgressBar()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BoutonParTour = New System.Windows.Forms.Button()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BoutonFicWP
        '
        resources.ApplyResources(Me.BoutonFicWP, "BoutonFicWP")
        Me.BoutonFicWP.Name = "BoutonFicWP"
        Me.ToolTip1.SetToolTip(Me.BoutonFicWP, resources.GetString("BoutonFicWP.ToolTip"))
        '
        'BoutonInscriptions
        '
        resources.ApplyResources(Me.BoutonInscriptions, "BoutonInscriptions")
        Me.BoutonInscriptions.Name = "BoutonInscriptions"
        Me.ToolTip1.SetToolTip(Me.BoutonInscriptions, resources.GetString("BoutonInscriptions.ToolTip"))
        '
        'BoutonPointage
        '
        resources.ApplyResources(Me.BoutonPointage, "BoutonPointage")
        Me.BoutonPointage.Name = "BoutonPointage"
        Me.ToolTip1.SetToolTip(Me.BoutonPointage, resources.GetString("BoutonPointage.ToolTip"))
        '
        'BoutonResultats
        '
        resources.ApplyResources(Me.BoutonResultats, "BoutonResultats")
        Me.BoutonResultats.Name = "BoutonResultats"
        Me.ToolTip1.SetToolTip(Me.BoutonResultats, resources.GetString("BoutonResultats.ToolTip"))
        '
        'BoutonQuitter
        '
        Me.BoutonQuitter.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.BoutonQuitter, "BoutonQuitter")
        Me.BoutonQuitter.Name = "BoutonQuitter"
        Me.ToolTip1.SetToolTip(Me.BoutonQuitter, resources.GetString("BoutonQuitter.ToolTip"))
        '
        'BoutonGrouperClasses
        '
        resources.ApplyResources(Me.BoutonGrouperClasses, "BoutonGrouperClasses")
        Me.BoutonGrouperClasses.Name = "BoutonGrouperClasses"
        Me.ToolTip1.SetToolTip(Me.BoutonGrouperClasses, resources.GetString("BoutonGrouperClasses.ToolTip"))
        '
        'BoutonSupprManche
        '
        resources.ApplyResources(Me.BoutonSupprManche, "BoutonSupprManche")
        Me.BoutonSupprManche.Name = "BoutonSupprManche"
        Me.ToolTip1.SetToolTip(Me.BoutonSupprManche, resources.GetString("BoutonSupprManche.ToolTip"))
        '
        'BoutonFeuil100
        '
        Me.BoutonFeuil100.Cursor = System.Windows.Forms.Cursors.Arrow
        resources.ApplyResources(Me.BoutonFeuil100, "BoutonFeuil100")
        Me.BoutonFeuil100.Name = "BoutonFeuil100"
        Me.ToolTip1.SetToolTip(Me.BoutonFeuil100, resources.GetString("BoutonFeuil100.ToolTip"))
        '
        'BoutonPenalites
        '
        resources.ApplyResources(Me.BoutonPenalites, "BoutonPenalites")
        Me.BoutonPenalites.Name = "BoutonPenalites"
        Me.ToolTip1.SetToolTip(Me.BoutonPenalites, resources.GetString("BoutonPenalites.ToolTip"))
        '
        'Timer1
        '
        Me.Timer1.Interval = 300000
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.SystemColors.Desktop
        Me.Label2.Name = "Label2"
        Me.Label2.UseWaitCursor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Name = "Label3"
        Me.Label3.UseWaitCursor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Name = "Label4"
        Me.Label4.UseWaitCursor = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.ForeColor = System.Drawing.SystemColors.Desktop
        Me.Label6.Name = "Label6"
        Me.Label6.UseWaitCursor = True
        '
        'BoutonPlacesDepart
        '
        resources.ApplyResources(Me.BoutonPlacesDepart, "BoutonPlacesDepart")
        Me.BoutonPlacesDepart.Name = "BoutonPlacesDepart"
        Me.ToolTip1.SetToolTip(Me.BoutonPlacesDepart, resources.GetString("BoutonPlacesDepart.ToolTip"))
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.PréférencesToolStripMenuItem, Me.ToolStripComboBoxLangue})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ÀProposToolStripMenuItem})
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        '
        'ÀProposToolStripMenuItem
        '
        Me.ÀProposToolStripMenuItem.Name = "ÀProposToolStripMenuItem"
        resources.ApplyResources(Me.ÀProposToolStripMenuItem, "ÀProposToolStripMenuItem")
        '
        'PréférencesToolStripMenuItem
        '
        Me.PréférencesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem, Me.PersonaliserLesTouchesDuPavéNumériqueToolStripMenuItem})
        Me.PréférencesToolStripMenuItem.Name = "PréférencesToolStripMenuItem"
        resources.ApplyResources(Me.PréférencesToolStripMenuItem, "PréférencesToolStripMenuItem")
        '
        'LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem
        '
        Me.LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem.CheckOnClick = True
        Me.LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem.Name = "LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem"
        resources.ApplyResources(Me.LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem, "LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem")
        '
        'PersonaliserLesTouchesDuPavéNumériqueToolStripMenuItem
        '
        Me.PersonaliserLesTouchesDuPavéNumériqueToolStripMenuItem.Name = "PersonaliserLesTouchesDuPavéNumériqueToolStripMenuItem"
        resources.ApplyResources(Me.PersonaliserLesTouchesDuPavéNumériqueToolStripMenuItem, "PersonaliserLesTouchesDuPavéNumériqueToolStripMenuItem")
        '
        'ToolStripComboBoxLangue
        '
        Me.ToolStripComboBoxLangue.Name = "ToolStripComboBoxLangue"
        resources.ApplyResources(Me.ToolStripComboBoxLangue, "ToolStripComboBoxLangue")
        '
        'Button16
        '
        resources.ApplyResources(Me.Button16, "Button16")
        Me.Button16.Name = "Button16"
        Me.ToolTip1.SetToolTip(Me.Button16, resources.GetString("Button16.ToolTip"))
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Timer2
        '
        Me.Timer2.Interval = 1000000
        '
        'ProgressBarprincipal
        '
        resources.ApplyResources(Me.ProgressBarprincipal, "ProgressBarprincipal")
        Me.ProgressBarprincipal.Maximum = 1000
        Me.ProgressBarprincipal.Name = "ProgressBarprincipal"
        Me.ProgressBarprincipal.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBarprincipal.UseWaitCursor = True
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 400
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        '
        'BoutonParTour
        '
        Me.BoutonParTour.Cursor = System.Windows.Forms.Cursors.Arrow
        resources.ApplyResources(Me.BoutonParTour, "BoutonParTour")
        Me.BoutonParTour.Name = "BoutonParTour"
        Me.ToolTip1.SetToolTip(Me.BoutonParTour, resources.GetString("BoutonParTour.ToolTip"))
        Me.BoutonParTour.UseVisualStyleBackColor = True
        '
        'NotifyIcon1
        '
        resources.ApplyResources(Me.NotifyIcon1, "NotifyIcon1")
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.UseWaitCursor = True
        '
        'principal
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.BoutonParTour)
        Me.Controls.Add(Me.ProgressBarprincipal)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.BoutonPlacesDepart)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BoutonPenalites)
        Me.Controls.Add(Me.BoutonFeuil100)
        Me.Controls.Add(Me.BoutonSupprManche)
        Me.Controls.Add(Me.BoutonGrouperClasses)
        Me.Controls.Add(Me.BoutonQuitter)
        Me.Controls.Add(Me.BoutonResultats)
        Me.Controls.Add(Me.BoutonPointage)
        Me.Controls.Add(Me.BoutonInscriptions)
        Me.Controls.Add(Me.BoutonFicWP)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.Name = "principal"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BoutonFicWP As System.Windows.Forms.Button
    Friend WithEvents BoutonInscriptions As System.Windows.Forms.Button
    Friend WithEvents BoutonPointage As System.Windows.Forms.Button
    Friend WithEvents BoutonResultats As System.Windows.Forms.Button
    Friend WithEvents BoutonQuitter As System.Windows.Forms.Button
    Friend WithEvents BoutonGrouperClasses As System.Windows.Forms.Button
    Friend WithEvents BoutonSupprManche As System.Windows.Forms.Button
    Friend WithEvents BoutonFeuil100 As System.Windows.Forms.Button
    Friend WithEvents BoutonPenalites As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents BoutonPlacesDepart As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ProgressBarprincipal As System.Windows.Forms.ProgressBar
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BoutonParTour As System.Windows.Forms.Button
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ÀProposToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PréférencesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PersonaliserLesTouchesDuPavéNumériqueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripComboBoxLangue As System.Windows.Forms.ToolStripComboBox

End Class
