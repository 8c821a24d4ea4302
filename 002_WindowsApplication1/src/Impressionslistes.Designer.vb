<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Impressionslistes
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
    Me.PrintPreviewControl1 = New System.Windows.Forms.PrintPreviewControl()
    Me.SuspendLayout()
    '
    'PrintDialog3
    '
    Me.PrintDialog3.Document = Me.PrintDocument3
    Me.PrintDialog3.UseEXDialog = True
    '
    'PrintPreviewControl1
    '
    Me.PrintPreviewControl1.AutoZoom = False
    Me.PrintPreviewControl1.Document = Me.PrintDocument3
    Me.PrintPreviewControl1.Location = New System.Drawing.Point(0, 0)
    Me.PrintPreviewControl1.Name = "PrintPreviewControl1"
    Me.PrintPreviewControl1.Size = New System.Drawing.Size(992, 467)
    Me.PrintPreviewControl1.TabIndex = 0
    Me.PrintPreviewControl1.Zoom = 0.39863130881094955R
    '
    'Impressionslistes
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(984, 460)
    Me.Controls.Add(Me.PrintPreviewControl1)
    Me.Name = "Impressionslistes"
    Me.Text = "Impression listes d'inscrits"
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents PrintDocument3 As System.Drawing.Printing.PrintDocument
  Friend WithEvents PrintDialog3 As System.Windows.Forms.PrintDialog
  Friend WithEvents PrintPreviewControl1 As System.Windows.Forms.PrintPreviewControl

End Class
