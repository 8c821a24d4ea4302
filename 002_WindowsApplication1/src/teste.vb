' Fills the grid on load with one row per compilManches entry, after montrerCompilManches has run,
' adding two inscrits fields looked up by the number in column 0.
Option Compare Text
Public Class teste
    Private Sub teste_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = trans("Test")
        DataGridView1.Refresh()

        montrerCompilManches()

        DataGridView1.Rows.Clear()
        With DataGridView1
            ' Eleven columns, one per slot of textbox(0 To 10), so each Rows.Add call fills a
            ' whole row.
            .ColumnCount = 11
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With


        Dim i As Integer
        Dim textbox(10) As Object
        ' Runs from 0 through nbInscrits inclusive, giving nbInscrits + 1 rows.
        For i = 0 To nbInscrits
            textbox(0) = compilManches(i, 0)
            textbox(1) = compilManches(i, 1)
            textbox(2) = compilManches(i, 2)
            textbox(3) = compilManches(i, 3)
            textbox(4) = compilManches(i, 4)
            textbox(5) = compilManches(i, 5)
            textbox(6) = compilManches(i, 6)
            textbox(7) = compilManches(i, 7)
            ' compilManches(i, 0) serves as the inscrits column index.
            textbox(8) = inscrits(5, compilManches(i, 0))
            textbox(9) = inscrits(2, compilManches(i, 0))
            textbox(10) = compilManches(i, 21)
            DataGridView1.Rows.Add(textbox)
            Application.DoEvents()
        Next

    
        DataGridView1.Refresh()

    End Sub
End Class
