<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class groupercategories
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Annuler = New System.Windows.Forms.Button()
        Me.listcatego5 = New System.Windows.Forms.ListBox()
        Me.listcatego4 = New System.Windows.Forms.ListBox()
        Me.listcatego3 = New System.Windows.Forms.ListBox()
        Me.listcatego2 = New System.Windows.Forms.ListBox()
        Me.listcatego1 = New System.Windows.Forms.ListBox()
        Me.listcatego0 = New System.Windows.Forms.ListBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.retrait1 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ajout1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(184, 481)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(103, 26)
        Me.Button1.TabIndex = 57
        Me.Button1.Text = "Annuler"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(160, 58)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(481, 13)
        Me.Label5.TabIndex = 56
        Me.Label5.Text = "Si vous souhaitez un tirage par catégorie, sans groupement, cliquez sur ""Remise à " & _
            "zéro"" puis ""Continuer"""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(87, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(601, 13)
        Me.Label1.TabIndex = 55
        Me.Label1.Text = "Par exemple, grouper les ""minimes filles"" et les ""minimes garçons"" et faire un au" & _
            "tre groupe avec les ""cadets"" et les ""cadettes""."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(170, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(450, 13)
        Me.Label2.TabIndex = 54
        Me.Label2.Text = "Vous pouvez choisir de grouper les catégories qui doivent partir sur une même lign" & _
            "e de départ."
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(493, 481)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(103, 26)
        Me.Button12.TabIndex = 51
        Me.Button12.Text = "Continuer"
        Me.ToolTip1.SetToolTip(Me.Button12, "Valider le choix affiché - finir le tirage au sort")
        '
        'Button10
        '
        Me.Button10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button10.Location = New System.Drawing.Point(342, 435)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(44, 28)
        Me.Button10.TabIndex = 44
        Me.Button10.Text = "<"
        '
        'Button9
        '
        Me.Button9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button9.Location = New System.Drawing.Point(342, 365)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(44, 28)
        Me.Button9.TabIndex = 42
        Me.Button9.Text = "<"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 400
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ToolTipTitle = "Tirage au sort : choix des catégories partant groupées"
        '
        'Annuler
        '
        Me.Annuler.Location = New System.Drawing.Point(367, 481)
        Me.Annuler.Name = "Annuler"
        Me.Annuler.Size = New System.Drawing.Size(103, 26)
        Me.Annuler.TabIndex = 50
        Me.Annuler.Text = "Remise à zéro"
        Me.ToolTip1.SetToolTip(Me.Annuler, "Effacer les groupes de catégories - un tirage au sort par catégorie")
        '
        'listcatego5
        '
        Me.listcatego5.FormattingEnabled = True
        Me.listcatego5.Location = New System.Drawing.Point(423, 407)
        Me.listcatego5.Name = "listcatego5"
        Me.listcatego5.Size = New System.Drawing.Size(120, 56)
        Me.listcatego5.TabIndex = 49
        Me.ToolTip1.SetToolTip(Me.listcatego5, "Les catégories de cette fenêtre courent ensemble")
        '
        'listcatego4
        '
        Me.listcatego4.FormattingEnabled = True
        Me.listcatego4.Location = New System.Drawing.Point(423, 337)
        Me.listcatego4.Name = "listcatego4"
        Me.listcatego4.Size = New System.Drawing.Size(120, 56)
        Me.listcatego4.TabIndex = 48
        Me.ToolTip1.SetToolTip(Me.listcatego4, "Les catégories de cette fenêtre courent ensemble")
        '
        'listcatego3
        '
        Me.listcatego3.FormattingEnabled = True
        Me.listcatego3.Location = New System.Drawing.Point(423, 267)
        Me.listcatego3.Name = "listcatego3"
        Me.listcatego3.Size = New System.Drawing.Size(120, 56)
        Me.listcatego3.TabIndex = 47
        Me.ToolTip1.SetToolTip(Me.listcatego3, "Les catégories de cette fenêtre courent ensemble")
        '
        'listcatego2
        '
        Me.listcatego2.FormattingEnabled = True
        Me.listcatego2.Location = New System.Drawing.Point(423, 197)
        Me.listcatego2.Name = "listcatego2"
        Me.listcatego2.Size = New System.Drawing.Size(120, 56)
        Me.listcatego2.TabIndex = 46
        Me.ToolTip1.SetToolTip(Me.listcatego2, "Les catégories de cette fenêtre courent ensemble")
        '
        'listcatego1
        '
        Me.listcatego1.FormattingEnabled = True
        Me.listcatego1.Location = New System.Drawing.Point(423, 127)
        Me.listcatego1.Name = "listcatego1"
        Me.listcatego1.Size = New System.Drawing.Size(120, 56)
        Me.listcatego1.TabIndex = 45
        Me.ToolTip1.SetToolTip(Me.listcatego1, "Les catégories de cette fenêtre courent ensemble")
        '
        'listcatego0
        '
        Me.listcatego0.FormattingEnabled = True
        Me.listcatego0.Location = New System.Drawing.Point(184, 127)
        Me.listcatego0.Name = "listcatego0"
        Me.listcatego0.Size = New System.Drawing.Size(120, 95)
        Me.listcatego0.TabIndex = 33
        Me.ToolTip1.SetToolTip(Me.listcatego0, "Liste des catégories qui courent séparément")
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.Location = New System.Drawing.Point(342, 225)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(44, 28)
        Me.Button8.TabIndex = 38
        Me.Button8.Text = "<"
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(342, 295)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(44, 28)
        Me.Button7.TabIndex = 40
        Me.Button7.Text = "<"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(419, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(301, 15)
        Me.Label4.TabIndex = 53
        Me.Label4.Text = "Catégorie(s) groupée(s) sur la ligne de départ"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(62, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(283, 15)
        Me.Label3.TabIndex = 52
        Me.Label3.Text = "Catégorie(s) seule(s) sur la ligne de départ"
        '
        'retrait1
        '
        Me.retrait1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.retrait1.Location = New System.Drawing.Point(342, 155)
        Me.retrait1.Name = "retrait1"
        Me.retrait1.Size = New System.Drawing.Size(44, 28)
        Me.retrait1.TabIndex = 36
        Me.retrait1.Text = "<"
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Location = New System.Drawing.Point(342, 407)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(44, 28)
        Me.Button5.TabIndex = 43
        Me.Button5.Text = ">"
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Location = New System.Drawing.Point(342, 337)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(44, 28)
        Me.Button4.TabIndex = 41
        Me.Button4.Text = ">"
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(342, 197)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(44, 28)
        Me.Button3.TabIndex = 37
        Me.Button3.Text = ">"
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(342, 267)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(44, 28)
        Me.Button2.TabIndex = 39
        Me.Button2.Text = ">"
        '
        'ajout1
        '
        Me.ajout1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ajout1.Location = New System.Drawing.Point(342, 127)
        Me.ajout1.Name = "ajout1"
        Me.ajout1.Size = New System.Drawing.Size(44, 28)
        Me.ajout1.TabIndex = 35
        Me.ajout1.Text = ">"
        '
        'groupercategories
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(783, 523)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Annuler)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.retrait1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.listcatego5)
        Me.Controls.Add(Me.listcatego4)
        Me.Controls.Add(Me.listcatego3)
        Me.Controls.Add(Me.listcatego2)
        Me.Controls.Add(Me.ajout1)
        Me.Controls.Add(Me.listcatego1)
        Me.Controls.Add(Me.listcatego0)
        Me.Name = "groupercategories"
        Me.Text = "Tirage au sort - Regrouper les catégories - WindPointage "
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Annuler As System.Windows.Forms.Button
    Friend WithEvents listcatego5 As System.Windows.Forms.ListBox
    Friend WithEvents listcatego4 As System.Windows.Forms.ListBox
    Friend WithEvents listcatego3 As System.Windows.Forms.ListBox
    Friend WithEvents listcatego2 As System.Windows.Forms.ListBox
    Friend WithEvents listcatego1 As System.Windows.Forms.ListBox
    Friend WithEvents listcatego0 As System.Windows.Forms.ListBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents retrait1 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ajout1 As System.Windows.Forms.Button
End Class
