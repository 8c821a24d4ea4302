Imports System.Reflection
Imports WindowsApplication1.My.MyProject
Imports System.IO.Compression
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel

''' <summary>
''' Scoring a race (pointage): sail numbers typed into the scoring box as its key handler takes
''' them and a double click in the ranking; corrections (insert, replace, delete, undo the last);
''' imports (paste, .txt, .xls and .xlsx column A); the end of the race. A UI timer plays the user at each
''' modal window: the file dialog gets the path, the input box the text, message boxes the queued
''' answer, else Yes where offered, else OK.
''' </summary>
Public Class PointageTests
    Implements IDisposable

    Private ReadOnly donnees As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "WP-data")
    Private ReadOnly dossier As String = Path.Combine(Path.GetTempPath(), "pointage test")
    ' Without MONO_IOMAP the dialogs' "...\WP-data\" start folder is not found and Mono opens the last
    ' one used, the desktop, whose absence stops the dialog.
    Private ReadOnly bureau As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    Private ReadOnly bureauCree As Boolean = Not Directory.Exists(bureau)
    Private ReadOnly fichiersAvant As String()
    Private ReadOnly journal As New GardeJournal
    Private ReadOnly pilote As New Timer With {.Interval = 50}
    Private ReadOnly reponses As New Queue(Of DialogResult)
    Private fichier As String, saisie As String
    Private ReadOnly f As pointage

    Public Sub New()
        Directory.CreateDirectory(donnees)
        Directory.CreateDirectory(dossier)
        Directory.CreateDirectory(bureau)
        fichiersAvant = Directory.GetFiles(donnees)
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        DetailNomFichier = "" : nGroupe = 0 : lettre = ""
        ' One group of two classes; the second sail carries the letter of the keypad's "/" key.
        groupeClasses(0, 0) = "LASER" : groupeClasses(0, 1) = "OPTIMIST"
        Dim voiles = {"F12", Global.WindowsApplication1.My.Settings.touche1 & "5", "7"}
        For i = 1 To 3
            inscrits(0, i) = CStr(i) : inscrits(1, i) = "NOM" & i : inscrits(2, i) = "Prenom"
            inscrits(3, i) = If(i < 3, "LASER", "OPTIMIST") : inscrits(4, i) = "Senior"
            inscrits(5, i) = voiles(i - 1) : inscrits(6, i) = "CV"
        Next
        AddHandler pilote.Tick, AddressOf Jouer
        pilote.Start()
        f = Forms.pointage
        f.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not f.IsDisposed Then f.numeroSuivant = 1 : f.Close() ' no end-of-race questions
        pilote.Dispose()
        lettre = "" : pointagEnCours = False
        Directory.Delete(dossier, True)
        If bureauCree Then Directory.Delete(bureau)
        For Each fi In Directory.GetFiles(donnees).Except(fichiersAvant)
            File.Delete(fi)
        Next
        journal.Dispose()
    End Sub

    Private Sub Jouer(sender As Object, e As EventArgs)
        ' Only the topmost modal window: the open dialog may first show a box of its own.
        Dim d = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
        If d Is Nothing Then Exit Sub
        Dim boutons = d.Controls.OfType(Of Button)().ToList()
        If d.GetType().Name = "DialogForm" Then ' open dialog
            d.Controls.OfType(Of ComboBox)().ElementAt(1).Text = fichier
            boutons.First(Function(b) b.Text = "Open").PerformClick()
        ElseIf d.GetType().Name = "MessageBoxForm" Then
            d.DialogResult = If(reponses.Count > 0, reponses.Dequeue(), If(boutons.Any(Function(b) b.Text = "Yes"), DialogResult.Yes, DialogResult.OK))
        Else ' input box
            d.Controls.OfType(Of TextBox)().First().Text = saisie
            boutons.First(Function(b) b.Text = "OK").PerformClick()
        End If
    End Sub

    ''' <summary>Types each key into the scoring box through its KeyPress handler, then Enter.</summary>
    Private Sub Taper(ParamArray numeros() As String)
        For Each numero In numeros
            For Each c In numero
                Dim e As New KeyPressEventArgs(c)
                GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.TextBox1, {e})
                If Not e.Handled Then f.TextBox1.AppendText(e.KeyChar)
            Next
            f.AcceptButton.PerformClick()
        Next
    End Sub

    Private Function Passages() As String()
        Return Enumerable.Range(0, 4000).Select(Function(i) pointageManche(i, 0, 0)).TakeWhile(Function(p) p IsNot Nothing).ToArray()
    End Function

    Private Function Classement() As String()
        Return f.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value) & " " & CStr(r.Cells(4).Value)).ToArray()
    End Function

    <Fact>
    Public Sub DesNumerosTapesAvecLeurLettreEtUnDoubleClicDansLeClassementRemplissentLaManche()
        Taper("f12", "/5", "7") ' lower case raised, keypad "/" gives its letter
        f.TextBox7.Text = "f" ' default letter, put before a bare number
        Taper("12")
        f.DataGridView1.CurrentCell = f.DataGridView1(1, 2) ' third in the ranking: 7
        GetType(DataGridView).GetMethod("OnCellMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.DataGridView1,
            {New DataGridViewCellMouseEventArgs(1, 2, 5, 5, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))})

        Assert.Equal({"1", "2", "3", "1", "3"}, Passages())
        Assert.Equal({"F12 2", "7 2", inscrits(5, 2) & " 1"}, Classement())
        Assert.Equal({"6", "F12"}, {f.Label1.Text, CStr(f.DataGridView3(1, 3).Value)})
    End Sub

    <Fact>
    Public Sub InsererRemplacerSupprimerPuisAnnulerLeDernierRejouentLeClassement()
        Taper("F12", "7", "F12", "7")
        f.DataGridView3.CurrentCell = f.DataGridView3(1, 1) : saisie = LCase(inscrits(5, 2))
        f.ToolStripMenuItem1.PerformClick() ' insert above passage 2: F12 A5 7 F12 7
        f.DataGridView3.CurrentCell = f.DataGridView3(1, 2) : saisie = "f12"
        f.ModifierLeNuméroToolStripMenuItem.PerformClick() ' replace passage 3: F12 A5 F12 F12 7
        f.DataGridView3.CurrentCell = f.DataGridView3(1, 0)
        f.ToolStripMenuItem2.PerformClick() ' delete passage 1, confirmed: A5 F12 F12 7
        f.SupprimerLaDernièreEntréeToolStripMenuItem.PerformClick() ' undo the last: A5 F12 F12

        Assert.Equal({"2", "1", "1"}, Passages())
        Assert.Equal({"F12 2", inscrits(5, 2) & " 1"}, Classement())
        Assert.Equal({"4", "3"}, {f.Label1.Text, CStr(f.DataGridView3.RowCount)})
    End Sub

    <Fact>
    Public Sub UnCollageUnTxtEtLaColonneADUnXlsAjoutentLeursNumerosJusquAuPremierVide()
        Clipboard.SetText("7" & vbTab & "x" & vbCrLf & "F12" & vbCrLf) ' two columns: the first is kept
        f.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1.PerformClick()
        fichier = Path.Combine(dossier, "passages.txt")
        File.WriteAllText(fichier, inscrits(5, 2) & vbTab & "NOM2" & vbCrLf & " 7 " & vbCrLf & vbCrLf & "F12" & vbCrLf)
        f.FormatTxtToolStripMenuItem.PerformClick()
        fichier = Path.Combine(dossier, "passages.xls")
        Dim classeur As New HSSFWorkbook()
        Dim feuille = classeur.CreateSheet("passages")
        feuille.CreateRow(0).CreateCell(0).SetCellValue(7.0) ' a number
        feuille.CreateRow(1).CreateCell(0).SetCellValue("F 12")
        feuille.GetRow(1).CreateCell(1).SetCellValue("7") ' column B: not read
        feuille.CreateRow(3).CreateCell(0).SetCellValue("7") ' after an empty cell: not read
        Using s = File.Create(fichier) : classeur.Write(s) : End Using
        f.FormatXlsToolStripMenuItem.PerformClick()
        fichier = Path.Combine(dossier, "passages.xlsx") ' numbers only, so no shared strings part
        Dim xlsx As New XSSFWorkbook()
        xlsx.CreateSheet("passages").CreateRow(0).CreateCell(0).SetCellValue(7.0)
        Using s = File.Create(fichier) : xlsx.Write(s) : End Using
        Using zip As New ZipArchive(File.Open(fichier, FileMode.Open), ZipArchiveMode.Update) : zip.GetEntry("xl/sharedStrings.xml").Delete() : End Using
        f.FormatXlsToolStripMenuItem.PerformClick()

        Assert.Equal({"3", "1", "2", "3", "3", "1", "3"}, Passages())
        Assert.Equal({"7 4", "F12 2", inscrits(5, 2) & " 1"}, Classement())
    End Sub

    <Fact>
    Public Sub LaFinDeMancheEstConfirmeeEtLeProgrammeNeSeFermePasPendantLePointage()
        Taper("7")
        Dim fermeture As New FormClosingEventArgs(CloseReason.UserClosing, False)
        GetType(principal).GetMethod("principal_FormClosing", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Forms.principal, {Nothing, fermeture})
        Assert.True(fermeture.Cancel)

        reponses.Enqueue(DialogResult.No) ' the race is not over
        f.Button1.PerformClick()
        reponses.Enqueue(DialogResult.Yes) : reponses.Enqueue(DialogResult.Yes) ' boats still on the course
        f.Button1.PerformClick()
        Assert.True(f.Visible AndAlso pointagEnCours)
        reponses.Enqueue(DialogResult.Yes) : reponses.Enqueue(DialogResult.No)
        f.Button1.PerformClick()

        Assert.False(f.Visible OrElse pointagEnCours)
        Assert.Equal({"3"}, Passages())
    End Sub
    <Fact>
    Public Sub LeSimulateurNeRepointeAucunCharAvantLesDeuxTiersDuGroupeEtLeChronometreTourne()
        f.Simulation200numérosToolStripMenuItem.PerformClick()
        Dim p = Passages()
        Assert.Equal(200, p.Length)
        Assert.All(Enumerable.Range(0, 199), Sub(i) Assert.NotEqual(p(i), p(i + 1))) ' 2 passages in a row, 2/3 of 3 entrants, differ

        f.Button4.PerformClick()
        Dim fin = Now.AddSeconds(1.5)
        Do While Now < fin
            Application.DoEvents()
        Loop
        Assert.Equal("0:00:01", f.Label6.Text)
    End Sub
End Class
