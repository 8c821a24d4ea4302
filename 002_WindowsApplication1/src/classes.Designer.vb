<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class classes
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
        Me.listclasse0 = New System.Windows.Forms.ListBox()
        Me.listclasse1 = New System.Windows.Forms.ListBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.ajout1 = New System.Windows.Forms.Button()
        Me.listclasse2 = New System.Windows.Forms.ListBox()
        Me.listclasse3 = New System.Windows.Forms.ListBox()
        Me.listclasse4 = New System.Windows.Forms.ListBox()
        Me.listclasse5 = New System.Windows.Forms.ListBox()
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
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout
        '
        'listclasse0
        '
        Me.listclasse0.FormattingEnabled = true
        Me.listclasse0.Location = New System.Drawing.Point(126, 72)
        Me.listclasse0.Name = "listclasse0"
        Me.listclasse0.Size = New System.Drawing.Size(120, 95)
        Me.listclasse0.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.listclasse0, "Liste des classes qui courent séparément")
        '
        'listclasse1
        '
        Me.listclasse1.FormattingEnabled = true
        Me.listclasse1.Location = New System.Drawing.Point(381, 72)
        Me.listclasse1.Name = "listclasse1"
        Me.listclasse1.Size = New System.Drawing.Size(120, 56)
        Me.listclasse1.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.listclasse1, "Liste des classes qui courent ensemble")
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = true
        Me.ListBox2.Location = New System.Drawing.Point(314, 145)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(120, 95)
        Me.ListBox2.TabIndex = 1
        '
        'ajout1
        '
        Me.ajout1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ajout1.Location = New System.Drawing.Point(292, 72)
        Me.ajout1.Name = "ajout1"
        Me.ajout1.Size = New System.Drawing.Size(44, 28)
        Me.ajout1.TabIndex = 3
        Me.ajout1.Text = ">"
        '
        'listclasse2
        '
        Me.listclasse2.FormattingEnabled = true
        Me.listclasse2.Location = New System.Drawing.Point(381, 142)
        Me.listclasse2.Name = "listclasse2"
        Me.listclasse2.Size = New System.Drawing.Size(120, 56)
        Me.listclasse2.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.listclasse2, "Liste des classes qui courent ensemble")
        '
        'listclasse3
        '
        Me.listclasse3.FormattingEnabled = true
        Me.listclasse3.Location = New System.Drawing.Point(381, 212)
        Me.listclasse3.Name = "listclasse3"
        Me.listclasse3.Size = New System.Drawing.Size(120, 56)
        Me.listclasse3.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.listclasse3, "Liste des classes qui courent ensemble")
        '
        'listclasse4
        '
        Me.listclasse4.FormattingEnabled = true
        Me.listclasse4.Location = New System.Drawing.Point(381, 282)
        Me.listclasse4.Name = "listclasse4"
        Me.listclasse4.Size = New System.Drawing.Size(120, 56)
        Me.listclasse4.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.listclasse4, "Liste des classes qui courent ensemble")
        '
        'listclasse5
        '
        Me.listclasse5.FormattingEnabled = true
        Me.listclasse5.Location = New System.Drawing.Point(381, 352)
        Me.listclasse5.Name = "listclasse5"
        Me.listclasse5.Size = New System.Drawing.Size(120, 56)
        Me.listclasse5.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.listclasse5, "Liste des classes qui courent ensemble")
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Button2.Location = New System.Drawing.Point(292, 212)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(44, 28)
        Me.Button2.TabIndex = 12
        Me.Button2.Text = ">"
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Button3.Location = New System.Drawing.Point(292, 142)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(44, 28)
        Me.Button3.TabIndex = 13
        Me.Button3.Text = ">"
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Button4.Location = New System.Drawing.Point(292, 282)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(44, 28)
        Me.Button4.TabIndex = 14
        Me.Button4.Text = ">"
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Button5.Location = New System.Drawing.Point(292, 352)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(44, 28)
        Me.Button5.TabIndex = 15
        Me.Button5.Text = ">"
        '
        'retrait1
        '
        Me.retrait1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.retrait1.Location = New System.Drawing.Point(292, 100)
        Me.retrait1.Name = "retrait1"
        Me.retrait1.Size = New System.Drawing.Size(44, 28)
        Me.retrait1.TabIndex = 16
        Me.retrait1.Text = "<"
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label3.Location = New System.Drawing.Point(91, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(189, 15)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Classes courant séparément"
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label4.Location = New System.Drawing.Point(361, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(173, 15)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Classes courant groupées"
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Button7.Location = New System.Drawing.Point(292, 240)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(44, 28)
        Me.Button7.TabIndex = 19
        Me.Button7.Text = "<"
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Button8.Location = New System.Drawing.Point(292, 170)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(44, 28)
        Me.Button8.TabIndex = 20
        Me.Button8.Text = "<"
        '
        'Button9
        '
        Me.Button9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Button9.Location = New System.Drawing.Point(292, 310)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(44, 28)
        Me.Button9.TabIndex = 21
        Me.Button9.Text = "<"
        '
        'Button10
        '
        Me.Button10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Button10.Location = New System.Drawing.Point(292, 380)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(44, 28)
        Me.Button10.TabIndex = 22
        Me.Button10.Text = "<"
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(326, 457)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(103, 26)
        Me.Button11.TabIndex = 1
        Me.Button11.Text = "Remise à Zéro"
        Me.ToolTip1.SetToolTip(Me.Button11, "Effacer les groupes de classes - Toutes les classes seront séparées")
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(452, 457)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(103, 26)
        Me.Button12.TabIndex = 2
        Me.Button12.Text = "Continuer"
        Me.ToolTip1.SetToolTip(Me.Button12, "Enregistrer la répartition des classes et revenir au menu principal")
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(29, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 15)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Label1"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 400
        Me.ToolTip1.ReshowDelay = 100
        '
        'classes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(682, 507)
        Me.ControlBox = false
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button11)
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
        Me.Controls.Add(Me.listclasse5)
        Me.Controls.Add(Me.listclasse4)
        Me.Controls.Add(Me.listclasse3)
        Me.Controls.Add(Me.listclasse2)
        Me.Controls.Add(Me.ajout1)
        Me.Controls.Add(Me.listclasse1)
        Me.Controls.Add(Me.listclasse0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "classes"
        Me.Text = "Les classes - WindPointage"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents listclasse0 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents listclasse1 As System.Windows.Forms.ListBox
    Friend WithEvents ajout1 As System.Windows.Forms.Button
    Friend WithEvents listclasse2 As System.Windows.Forms.ListBox
    Friend WithEvents listclasse3 As System.Windows.Forms.ListBox
    Friend WithEvents listclasse4 As System.Windows.Forms.ListBox
    Friend WithEvents listclasse5 As System.Windows.Forms.ListBox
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
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
