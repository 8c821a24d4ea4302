<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class groupertirageclasses
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.listgroupeclassdepart0 = New System.Windows.Forms.ListBox()
        Me.listgroupeclassdepart1 = New System.Windows.Forms.ListBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.ajout1 = New System.Windows.Forms.Button()
        Me.listgroupeclassdepart2 = New System.Windows.Forms.ListBox()
        Me.listgroupeclassdepart3 = New System.Windows.Forms.ListBox()
        Me.listgroupeclassdepart4 = New System.Windows.Forms.ListBox()
        Me.listgroupeclassdepart5 = New System.Windows.Forms.ListBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.retrait1 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Annuler = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'listgroupeclassdepart0
        '
        Me.listgroupeclassdepart0.FormattingEnabled = True
        Me.listgroupeclassdepart0.Location = New System.Drawing.Point(131, 121)
        Me.listgroupeclassdepart0.Name = "listgroupeclassdepart0"
        Me.listgroupeclassdepart0.Size = New System.Drawing.Size(120, 95)
        Me.listgroupeclassdepart0.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.listgroupeclassdepart0, "Liste des classes qui courent séparément")
        '
        'listgroupeclassdepart1
        '
        Me.listgroupeclassdepart1.FormattingEnabled = True
        Me.listgroupeclassdepart1.Location = New System.Drawing.Point(370, 121)
        Me.listgroupeclassdepart1.Name = "listgroupeclassdepart1"
        Me.listgroupeclassdepart1.Size = New System.Drawing.Size(120, 56)
        Me.listgroupeclassdepart1.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.listgroupeclassdepart1, "Liste des classes qui courent ensemble")
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(314, 145)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(120, 95)
        Me.ListBox2.TabIndex = 1
        '
        'ajout1
        '
        Me.ajout1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ajout1.Location = New System.Drawing.Point(289, 121)
        Me.ajout1.Name = "ajout1"
        Me.ajout1.Size = New System.Drawing.Size(44, 28)
        Me.ajout1.TabIndex = 1
        Me.ajout1.Text = ">"
        '
        'listgroupeclassdepart2
        '
        Me.listgroupeclassdepart2.FormattingEnabled = True
        Me.listgroupeclassdepart2.Location = New System.Drawing.Point(370, 191)
        Me.listgroupeclassdepart2.Name = "listgroupeclassdepart2"
        Me.listgroupeclassdepart2.Size = New System.Drawing.Size(120, 56)
        Me.listgroupeclassdepart2.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.listgroupeclassdepart2, "Liste des classes qui courent ensemble")
        '
        'listgroupeclassdepart3
        '
        Me.listgroupeclassdepart3.FormattingEnabled = True
        Me.listgroupeclassdepart3.Location = New System.Drawing.Point(370, 261)
        Me.listgroupeclassdepart3.Name = "listgroupeclassdepart3"
        Me.listgroupeclassdepart3.Size = New System.Drawing.Size(120, 56)
        Me.listgroupeclassdepart3.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.listgroupeclassdepart3, "Liste des classes qui courent ensemble")
        '
        'listgroupeclassdepart4
        '
        Me.listgroupeclassdepart4.FormattingEnabled = True
        Me.listgroupeclassdepart4.Location = New System.Drawing.Point(370, 331)
        Me.listgroupeclassdepart4.Name = "listgroupeclassdepart4"
        Me.listgroupeclassdepart4.Size = New System.Drawing.Size(120, 56)
        Me.listgroupeclassdepart4.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.listgroupeclassdepart4, "Liste des classes qui courent ensemble")
        '
        'listgroupeclassdepart5
        '
        Me.listgroupeclassdepart5.FormattingEnabled = True
        Me.listgroupeclassdepart5.Location = New System.Drawing.Point(370, 401)
        Me.listgroupeclassdepart5.Name = "listgroupeclassdepart5"
        Me.listgroupeclassdepart5.Size = New System.Drawing.Size(120, 56)
        Me.listgroupeclassdepart5.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.listgroupeclassdepart5, "Liste des classes qui courent ensemble")
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(289, 261)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(44, 28)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = ">"
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(289, 191)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(44, 28)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = ">"
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Location = New System.Drawing.Point(289, 331)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(44, 28)
        Me.Button4.TabIndex = 7
        Me.Button4.Text = ">"
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Location = New System.Drawing.Point(289, 401)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(44, 28)
        Me.Button5.TabIndex = 9
        Me.Button5.Text = ">"
        '
        'retrait1
        '
        Me.retrait1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.retrait1.Location = New System.Drawing.Point(289, 149)
        Me.retrait1.Name = "retrait1"
        Me.retrait1.Size = New System.Drawing.Size(44, 28)
        Me.retrait1.TabIndex = 2
        Me.retrait1.Text = "<"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(264, 15)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Classe(s) séparée(s) sur la ligne de départ"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(366, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(282, 15)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Classe(s) groupée(s) sur la ligne de départ"
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(289, 289)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(44, 28)
        Me.Button7.TabIndex = 6
        Me.Button7.Text = "<"
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.Location = New System.Drawing.Point(289, 219)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(44, 28)
        Me.Button8.TabIndex = 4
        Me.Button8.Text = "<"
        '
        'Button9
        '
        Me.Button9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button9.Location = New System.Drawing.Point(289, 359)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(44, 28)
        Me.Button9.TabIndex = 8
        Me.Button9.Text = "<"
        '
        'Button10
        '
        Me.Button10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button10.Location = New System.Drawing.Point(289, 429)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(44, 28)
        Me.Button10.TabIndex = 10
        Me.Button10.Text = "<"
        '
        'Annuler
        '
        Me.Annuler.Location = New System.Drawing.Point(314, 475)
        Me.Annuler.Name = "Annuler"
        Me.Annuler.Size = New System.Drawing.Size(103, 26)
        Me.Annuler.TabIndex = 16
        Me.Annuler.Text = "Remise à zéro"
        Me.ToolTip1.SetToolTip(Me.Annuler, "Effacer les groupes de classes. Un tirage au sort par classe")
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(440, 475)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(103, 26)
        Me.Button12.TabIndex = 17
        Me.Button12.Text = "Continuer"
        Me.ToolTip1.SetToolTip(Me.Button12, "Valider le choix affiché. Finir le tirage au sort")
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 400
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ToolTipTitle = "Tirage au sort. Choix des classes partant groupées"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(92, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(489, 13)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Par exemple, grouper les ""Classes 2"" et les ""Formule A"" et faire un autre groupe " & _
    "avec les ""Classes 3"""
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(107, 52)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(460, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Si vous souhaitez un tirage par classe, sans groupement, cliquez sur ""Remise à zé" & _
    "ro"" puis ""Continuer"""
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(131, 475)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(103, 26)
        Me.Button1.TabIndex = 32
        Me.Button1.Text = "Annuler"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(83, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(531, 13)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "Parmi les classes qui courent ensembles, vous pouvez définir lesquelles auront de" & _
    "s lignes de départ communes."
        '
        'groupertirageclasses
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(682, 507)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Annuler)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.retrait1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.listgroupeclassdepart5)
        Me.Controls.Add(Me.listgroupeclassdepart4)
        Me.Controls.Add(Me.listgroupeclassdepart3)
        Me.Controls.Add(Me.listgroupeclassdepart2)
        Me.Controls.Add(Me.ajout1)
        Me.Controls.Add(Me.listgroupeclassdepart1)
        Me.Controls.Add(Me.listgroupeclassdepart0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "groupertirageclasses"
        Me.Text = "Tirage au sort. Regrouper les classes - WindPointage"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents listgroupeclassdepart0 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents listgroupeclassdepart1 As System.Windows.Forms.ListBox
    Friend WithEvents ajout1 As System.Windows.Forms.Button
    Friend WithEvents listgroupeclassdepart2 As System.Windows.Forms.ListBox
    Friend WithEvents listgroupeclassdepart3 As System.Windows.Forms.ListBox
    Friend WithEvents listgroupeclassdepart4 As System.Windows.Forms.ListBox
    Friend WithEvents listgroupeclassdepart5 As System.Windows.Forms.ListBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents retrait1 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Annuler As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
