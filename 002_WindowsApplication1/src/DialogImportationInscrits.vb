''' <summary>
''' Shows the audit of an entrants import: AuditerImport sets Label1 (lines found) and Label2
''' (incomplete lines left out) before showing it; OK closes it.
''' </summary>
Public Class DialogImportationInscrits

    Private Sub DialogImportationInscrits_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = "WindPointage - " & trans("Import")
    End Sub

End Class
