Option Compare Text
Imports System.IO
''' <summary>
''' Network view: the scoring computer rewrites its .wpf after every passage and every 5 minutes;
''' this window reads that file with chargertout into ensemble, without touching the open
''' competition, and lists the passages of the latest race of each group as the scoring window
''' does. The timer reads the file again whenever its date has changed.
''' </summary>
Public Class visualisation
    Public fichier As String
    Private dateLue As Date

    Private Sub visualisation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = trans("VisualPtgeAutreOrdi") & " - WindPointage"
        ButtonFichier.Text = trans("Fichier")
        ButtonActualiser.Text = trans("Actualiser")
        ButtonRetour.Text = trans("Continuer")
        If fichier = "" Then
            choisirfichier()
        Else
            dateLue = Nothing
            actualiser()
        End If
        Timer1.Start()
    End Sub

    Private Sub visualisation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Timer1.Stop()
    End Sub

    Private Sub ButtonFichier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFichier.Click
        choisirfichier()
    End Sub

    Private Sub ButtonActualiser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonActualiser.Click
        dateLue = Nothing
        actualiser()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        actualiser()
    End Sub

    Private Sub choisirfichier()
        OpenFileDialog1.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\"
        OpenFileDialog1.Filter = trans("FichiersWP") & " (*.wpf)|*.wpf"
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub
        fichier = OpenFileDialog1.FileName
        dateLue = Nothing
        actualiser()
    End Sub

    ''' <summary>
    ''' Reads the file when its date differs from the last good read. A read that fails (the
    ''' scoring computer is writing the file) keeps the last list and is tried again on the next tick.
    ''' </summary>
    Public Sub actualiser()
        If fichier = "" OrElse Not File.Exists(fichier) Then Exit Sub
        Dim dateFichier As Date = File.GetLastWriteTime(fichier)
        If dateFichier = dateLue Then Exit Sub
        Try
            chargertout(fichier)
        Catch ex As Exception
            Exit Sub
        End Try
        Dim distInscrits(,) As String = ensemble(0)
        Dim distPointage(,,) As String = ensemble(1)
        Dim distGroupes(,) As String = ensemble(2)
        Dim distCompet As competition = ensemble(3)
        ReDim ensemble(3)
        dateLue = dateFichier
        Label1.Text = distCompet.nom & "  " & distCompet.titre
        Label2.Text = fichier & "  " & dateFichier.ToLongTimeString
        remplirdatagrid(distInscrits, distPointage, distGroupes)
    End Sub

    ''' <summary>
    ''' One title line per group (its classes and race number), then its passages: rank, sail
    ''' number, first name, name and the lap the passage ends. Non-registered entrants are red.
    ''' </summary>
    Private Sub remplirdatagrid(ByVal distInscrits(,) As String, ByVal distPointage(,,) As String, ByVal distGroupes(,) As String)
        Dim g, m, p, i, ref As Integer
        Dim classes As String
        DataGridView1.Rows.Clear()
        With DataGridView1
            .ColumnCount = 5
            .Columns(0).Name = trans("Rang")
            .Columns(0).Width = 40
            .Columns(1).Name = trans("Num")
            .Columns(1).Width = 60
            .Columns(2).Name = trans("Prenom")
            .Columns(2).Width = 90
            .Columns(3).Name = trans("Nom")
            .Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .Columns(4).Name = trans("Tour")
            .Columns(4).Width = 50
        End With
        For g = 0 To distPointage.GetUpperBound(2)
            ' dernière manche pointée du groupe
            m = -1
            While m < distPointage.GetUpperBound(1) AndAlso distPointage(0, m + 1, g) <> Nothing
                m = m + 1
            End While
            If m < 0 Then Continue For
            classes = distGroupes(g, 0)
            For i = 1 To 9
                If distGroupes(g, i) = Nothing Then Exit For
                classes = classes & "  " & distGroupes(g, i)
            Next
            DataGridView1.Rows.Add(New Object() {"", "", "", classes & " - " & trans("manche") & " " & (m + 1), ""})
            DataGridView1.Rows(DataGridView1.RowCount - 1).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            Dim tours As New Dictionary(Of String, Integer)
            p = 0
            While p <= distPointage.GetUpperBound(0) AndAlso distPointage(p, m, g) <> Nothing
                ref = CInt(distPointage(p, m, g))
                If tours.ContainsKey(distPointage(p, m, g)) Then
                    tours(distPointage(p, m, g)) += 1
                Else
                    tours(distPointage(p, m, g)) = 1
                End If
                DataGridView1.Rows.Add(New Object() {p + 1, distInscrits(C_NUM_CHAR, ref), distInscrits(C_PRENOM, ref), distInscrits(C_NOM, ref), tours(distPointage(p, m, g))})
                If distInscrits(C_NOM, ref) Like trans("NONINSCRIT") Then
                    DataGridView1.Rows(DataGridView1.RowCount - 1).DefaultCellStyle.ForeColor = Color.Red
                End If
                p = p + 1
            End While
        Next
    End Sub
End Class
