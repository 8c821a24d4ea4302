<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class identitecompet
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxNom = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxTitre = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxVille = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxClub = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker()
        Me.LabelFichier = New System.Windows.Forms.Label()
        Me.ButtonNouveau = New System.Windows.Forms.Button()
        Me.ButtonOuvrir = New System.Windows.Forms.Button()
        Me.ButtonEnregistrer = New System.Windows.Forms.Button()
        Me.ButtonExporter = New System.Windows.Forms.Button()
        Me.ButtonImporterInscrits = New System.Windows.Forms.Button()
        Me.ButtonImporterManches = New System.Windows.Forms.Button()
        Me.ButtonRetour = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nom de la compétition"
        '
        'TextBoxNom
        '
        Me.TextBoxNom.Location = New System.Drawing.Point(170, 20)
        Me.TextBoxNom.Name = "TextBoxNom"
        Me.TextBoxNom.Size = New System.Drawing.Size(260, 20)
        Me.TextBoxNom.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Titre"
        '
        'TextBoxTitre
        '
        Me.TextBoxTitre.Location = New System.Drawing.Point(170, 54)
        Me.TextBoxTitre.Name = "TextBoxTitre"
        Me.TextBoxTitre.Size = New System.Drawing.Size(260, 20)
        Me.TextBoxTitre.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 91)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Ville"
        '
        'TextBoxVille
        '
        Me.TextBoxVille.Location = New System.Drawing.Point(170, 88)
        Me.TextBoxVille.Name = "TextBoxVille"
        Me.TextBoxVille.Size = New System.Drawing.Size(260, 20)
        Me.TextBoxVille.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 125)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Club"
        '
        'TextBoxClub
        '
        Me.TextBoxClub.Location = New System.Drawing.Point(170, 122)
        Me.TextBoxClub.Name = "TextBoxClub"
        Me.TextBoxClub.Size = New System.Drawing.Size(260, 20)
        Me.TextBoxClub.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 159)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Date de début"
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(170, 156)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(260, 20)
        Me.DateTimePicker1.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 193)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Date de fin"
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.Location = New System.Drawing.Point(170, 190)
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.Size = New System.Drawing.Size(260, 20)
        Me.DateTimePicker2.TabIndex = 11
        '
        'LabelFichier
        '
        Me.LabelFichier.Location = New System.Drawing.Point(20, 234)
        Me.LabelFichier.Name = "LabelFichier"
        Me.LabelFichier.Size = New System.Drawing.Size(410, 40)
        Me.LabelFichier.TabIndex = 12
        '
        'ButtonNouveau
        '
        Me.ButtonNouveau.Location = New System.Drawing.Point(450, 20)
        Me.ButtonNouveau.Name = "ButtonNouveau"
        Me.ButtonNouveau.Size = New System.Drawing.Size(210, 28)
        Me.ButtonNouveau.TabIndex = 13
        Me.ButtonNouveau.Text = "Nouvelle compétition"
        Me.ButtonNouveau.UseVisualStyleBackColor = True
        '
        'ButtonOuvrir
        '
        Me.ButtonOuvrir.Location = New System.Drawing.Point(450, 56)
        Me.ButtonOuvrir.Name = "ButtonOuvrir"
        Me.ButtonOuvrir.Size = New System.Drawing.Size(210, 28)
        Me.ButtonOuvrir.TabIndex = 14
        Me.ButtonOuvrir.Text = "Ouvrir..."
        Me.ButtonOuvrir.UseVisualStyleBackColor = True
        '
        'ButtonEnregistrer
        '
        Me.ButtonEnregistrer.Location = New System.Drawing.Point(450, 92)
        Me.ButtonEnregistrer.Name = "ButtonEnregistrer"
        Me.ButtonEnregistrer.Size = New System.Drawing.Size(210, 28)
        Me.ButtonEnregistrer.TabIndex = 15
        Me.ButtonEnregistrer.Text = "Enregistrer"
        Me.ButtonEnregistrer.UseVisualStyleBackColor = True
        '
        'ButtonExporter
        '
        Me.ButtonExporter.Location = New System.Drawing.Point(450, 144)
        Me.ButtonExporter.Name = "ButtonExporter"
        Me.ButtonExporter.Size = New System.Drawing.Size(210, 28)
        Me.ButtonExporter.TabIndex = 16
        Me.ButtonExporter.Text = "Exporter en texte (.wp1 / .wp2)"
        Me.ButtonExporter.UseVisualStyleBackColor = True
        '
        'ButtonImporterInscrits
        '
        Me.ButtonImporterInscrits.Location = New System.Drawing.Point(450, 180)
        Me.ButtonImporterInscrits.Name = "ButtonImporterInscrits"
        Me.ButtonImporterInscrits.Size = New System.Drawing.Size(210, 28)
        Me.ButtonImporterInscrits.TabIndex = 17
        Me.ButtonImporterInscrits.Text = "Importer les inscrits (.wp1)"
        Me.ButtonImporterInscrits.UseVisualStyleBackColor = True
        '
        'ButtonImporterManches
        '
        Me.ButtonImporterManches.Location = New System.Drawing.Point(450, 216)
        Me.ButtonImporterManches.Name = "ButtonImporterManches"
        Me.ButtonImporterManches.Size = New System.Drawing.Size(210, 28)
        Me.ButtonImporterManches.TabIndex = 18
        Me.ButtonImporterManches.Text = "Importer les manches (.wp2)"
        Me.ButtonImporterManches.UseVisualStyleBackColor = True
        '
        'ButtonRetour
        '
        Me.ButtonRetour.Location = New System.Drawing.Point(450, 268)
        Me.ButtonRetour.Name = "ButtonRetour"
        Me.ButtonRetour.Size = New System.Drawing.Size(210, 28)
        Me.ButtonRetour.TabIndex = 19
        Me.ButtonRetour.Text = "Continuer"
        Me.ButtonRetour.UseVisualStyleBackColor = True
        Me.ButtonRetour.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ToolTip1.SetToolTip(Me.ButtonRetour, "Retour menu principal")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Fichiers WindPointage (*.wpf) |*.wpf"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "wpf"
        Me.SaveFileDialog1.Filter = "Fichiers WindPointage (*.wpf) |*.wpf"
        '
        'identitecompet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonRetour
        Me.ClientSize = New System.Drawing.Size(680, 314)
        Me.Controls.Add(Me.ButtonRetour)
        Me.Controls.Add(Me.ButtonImporterManches)
        Me.Controls.Add(Me.ButtonImporterInscrits)
        Me.Controls.Add(Me.ButtonExporter)
        Me.Controls.Add(Me.ButtonEnregistrer)
        Me.Controls.Add(Me.ButtonOuvrir)
        Me.Controls.Add(Me.ButtonNouveau)
        Me.Controls.Add(Me.LabelFichier)
        Me.Controls.Add(Me.DateTimePicker2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBoxClub)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBoxVille)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxTitre)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxNom)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "identitecompet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Fichier compétition - WindPointage"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxNom As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTitre As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxVille As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxClub As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelFichier As System.Windows.Forms.Label
    Friend WithEvents ButtonNouveau As System.Windows.Forms.Button
    Friend WithEvents ButtonOuvrir As System.Windows.Forms.Button
    Friend WithEvents ButtonEnregistrer As System.Windows.Forms.Button
    Friend WithEvents ButtonExporter As System.Windows.Forms.Button
    Friend WithEvents ButtonImporterInscrits As System.Windows.Forms.Button
    Friend WithEvents ButtonImporterManches As System.Windows.Forms.Button
    Friend WithEvents ButtonRetour As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
