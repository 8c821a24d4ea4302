' Handles Ctrl+S on the feuillede100 form by calling identitecompet.SauvegardeSurDemande; the
' FormClosing handler takes no action.
Imports GemBox.Spreadsheet
Imports System.Windows.Forms.DataGridView
Imports System.Windows.Forms.DataGridViewCellEventArgs
Imports System.Windows.Forms.DataGridViewCell

Partial Public Class feuillede100
    Inherits System.Windows.Forms.Form

    Private Sub feuillede100_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub feuillede100_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' e.Control is true whenever Ctrl is held, even alongside Shift or Alt, so Ctrl+Shift+S
        ' also triggers the call.
        If e.Control = True AndAlso e.KeyCode = Keys.S Then 'ctrl + S

            identitecompet.SauvegardeSurDemande()

        End If


    End Sub

End Class
