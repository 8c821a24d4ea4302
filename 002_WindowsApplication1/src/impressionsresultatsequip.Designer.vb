<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class impressionsresultatsequip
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
        Me.PrintDocument3 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialog3 = New System.Windows.Forms.PrintDialog()
        Me.SuspendLayout()
        '
        'PrintDialog3
        '
        Me.PrintDialog3.Document = Me.PrintDocument3
        Me.PrintDialog3.UseEXDialog = True
        '
        'impressionsresultatsequip
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(321, 266)
        Me.Name = "impressionsresultatsequip"
        Me.Text = "Impression résultats par équipe"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PrintDocument3 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog3 As System.Windows.Forms.PrintDialog
End Class
