Imports System.Drawing
Imports System.Reflection
Imports WindowsApplication1.My.MyProject

''' <summary>
''' The sheet of 100 (feuillede100) and the lap-by-lap view (tourpartour) on a group LASER + OPTIMIST
''' of six entrants and two scored races. A UI timer plays the user at each modal window: the input
''' box gets the next queued text (Cancel when none is left), the save dialog a file name, message
''' boxes OK (their texts are kept).
''' </summary>
Public Class Feuille100Tests
    Implements IDisposable

    ''' <summary>
    ''' Sails of entrants 1 to 6 in order, so an entrant number is the sail's index plus one: "201"
    ''' is at index 4, which makes it entrant 5.
    ''' </summary>
    Private Shared ReadOnly Voiles As String() = {"101", "102", "103", "104", "201", "202"}
    ''' <summary>
    ''' Eighteen passages by the six boats; 101 passes at positions 1, 7 and 12.
    ''' </summary>
    Private Const COURSE1 As String = "101 102 103 201 104 202 101 102 103 201 104 101 102 202 103 201 104 202"
    ''' <summary>
    ''' Seven passages of race 2, in which 103 and 202 never pass.
    ''' </summary>
    Private Const COURSE2 As String = "101 201 102 101 201 102 104"
    Private ReadOnly journal As New GardeJournal
    ''' <summary>
    ''' Target of the text export; the save dialog is given this path and Dispose deletes it.
    ''' </summary>
    Private ReadOnly fichier As String = Path.Combine(Path.GetTempPath(), "feuille100 manche.txt")
    ''' <summary>
    ''' Runs from the constructor until Dispose, answering every modal box that the test's calls
    ''' open.
    ''' </summary>
    Private ReadOnly pilote As New Timer With {.Interval = 50}
    ''' <summary>
    ''' Texts for successive input boxes, taken in order; once the queue is empty, the next box is
    ''' cancelled.
    ''' </summary>
    Private ReadOnly saisies As New Queue(Of String)
    ''' <summary>
    ''' Text of each message box answered, in order, kept for the assertions.
    ''' </summary>
    Private ReadOnly boites As New List(Of String)
    ''' <summary>
    ''' An exception thrown in a timer tick would not reach the test, so Ouvrir stores it here and
    ''' Dispose rethrows it after cleanup.
    ''' </summary>
    Private erreur As Exception

    Public Sub New()
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        ' Group 0 joins two classes: entrants 1 to 4 sail LASER, entrants 5 and 6 sail OPTIMIST,
        ' and all are Senior.
        groupeClasses(0, 0) = "LASER" : groupeClasses(0, 1) = "OPTIMIST"
        For i = 1 To 6
            inscrits(0, i) = CStr(i) : inscrits(1, i) = "NOM" & i : inscrits(2, i) = "Prenom" & i
            inscrits(3, i) = If(i <= 4, "LASER", "OPTIMIST") : inscrits(4, i) = "Senior" : inscrits(5, i) = Voiles(i - 1)
        Next
        ' Races 1 and 2 of group 0 are scored, and the names and settings below are set before any
        ' window is opened.
        Pointer(0, COURSE1) : Pointer(1, COURSE2)
        DetailNomFichier = "" : NomFichierSeul = "coupe" : nGroupe = 0
        Global.WindowsApplication1.My.Settings.LanceAutoApp = False
        AddHandler pilote.Tick, AddressOf Jouer
        pilote.Start()
    End Sub

    ''' <summary>
    ''' Setting a My.Forms default instance to Nothing disposes it, so the next test gets fresh
    ''' windows; the stored error is thrown last so that the cleanup runs first.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        pilote.Dispose()
        Forms.feuillede100 = Nothing : Forms.tourpartour = Nothing
        File.Delete(fichier)
        journal.Dispose()
        If erreur IsNot Nothing Then Throw erreur
    End Sub

    ''' <summary>
    ''' Writes all 4000 rows of race manche in group 0: the entrant number of each passage, then
    ''' Nothing, which clears longer earlier data. For example, "104" gives "4" at row 0 and Nothing
    ''' from row 1 on.
    ''' </summary>
    Private Shared Sub Pointer(manche As Integer, passages As String)
        Dim p = passages.Split(" "c)
        For i = 0 To 3999
            pointageManche(i, manche, 0) = If(i < p.Length, CStr(Array.IndexOf(Voiles, p(i)) + 1), Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Reads up to the first Nothing and turns each stored entrant number back into its sail
    ''' through row 5 of inscrits, so entrant 7 shows as the sail copied into it.
    ''' </summary>
    Private Shared Function Manche(m As Integer) As String
        Dim l As New List(Of String)
        While pointageManche(l.Count, m, 0) IsNot Nothing
            l.Add(inscrits(5, CInt(pointageManche(l.Count, m, 0))))
        End While
        Return String.Join(" ", l)
    End Function

    ''' <summary>
    ''' Windows are told apart by type: message boxes are answered OK, the save dialog and the plain
    ''' input-box Form are filled, and the windows under test are left to their own action.
    ''' </summary>
    Private Sub Jouer(sender As Object, e As EventArgs)
        For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToArray()
            Dim boutons = d.Controls.OfType(Of Button)().ToList()
            If d.GetType().Name = "MessageBoxForm" Then
                boites.Add(TexteDeLaBoite(d))
                d.DialogResult = DialogResult.OK
            ElseIf d.GetType().Name = "DialogForm" Then ' save dialog
                ' The second combo box of the save dialog takes the file name.
                d.Controls.OfType(Of ComboBox)().ElementAt(1).Text = fichier
                boutons.First(Function(b) b.Text = "Save").PerformClick()
            ElseIf d.GetType() Is GetType(Form) Then ' input box
                ' Continue For skips the dequeue and accept below once the box has been cancelled.
                If saisies.Count = 0 Then d.CancelButton.PerformClick() : Continue For
                d.Controls.OfType(Of TextBox)().First().Text = saisies.Dequeue()
                d.AcceptButton.PerformClick()
            End If
        Next
    End Sub

    ' The window opened as the main menu opens it; a second timer acts on it once it is shown (a
    ' timer's tick does not run again while busy, so the first stays free for the boxes it opens).
    Private Sub Ouvrir(fenetre As Form, action As Action(Of Form))
        Dim lanceur As New Timer With {.Interval = 50}
        AddHandler lanceur.Tick, Sub()
                                     ' Disposed on its first tick, so the action runs only once.
                                     lanceur.Dispose()
                                     Try
                                         action(fenetre)
                                     Catch ex As Exception
                                         erreur = ex
                                     End Try
                                     ' Closing ends the ShowDialog call below, which blocks until
                                     ' then.
                                     fenetre.Close()
                                 End Sub
        ' Starting the timer on Shown lets the action run only once the window is displayed.
        AddHandler fenetre.Shown, Sub() lanceur.Start()
        fenetre.ShowDialog()
    End Sub

    ' The sheet shown, with the cell (column, row) made current.
    Private Function Feuille(colonne As Integer, ligne As Integer) As feuillede100
        ' Shown non-modally if needed; the current cell picks the passage the menu items act on,
        ' with row r being passage r+1 of the race.
        Dim f = Forms.feuillede100
        If Not f.Visible Then f.Show()
        f.DataGridView1.CurrentCell = f.DataGridView1(colonne, ligne)
        Return f
    End Function

    Private Shared Function Colonne(g As DataGridView, c As Integer, Optional couleur As Color = Nothing) As String
        ' couleur defaults to Color.Empty, which turns the colour filter off; otherwise only cells
        ' with that back colour count.
        Return String.Join(" ", g.Rows.Cast(Of DataGridViewRow)().Where(Function(r) CStr(r.Cells(c).Value) <> "" AndAlso (couleur.IsEmpty OrElse r.Cells(c).Style.BackColor = couleur)).Select(Function(r) CStr(r.Cells(c).Value)))
    End Function

    <Fact>
    Public Sub LaFeuilleMontreLaMancheMarqueLePremierEtExporteChaqueMancheUnNumeroParPassage()
        Dim vu As New List(Of String)
        Ouvrir(Forms.feuillede100, Sub(d)
                                       Dim f = DirectCast(d, feuillede100)
                                       ' Column 1 lists the race's sails in passage order, so it
                                       ' must equal COURSE1.
                                       vu.Add(Colonne(f.DataGridView1, 1))
                                       f.CheckBox1.Checked = True
                                       f.RadioButton3.Checked = True
                                       ' Cyan marks the three 101 passages. Column 2 numbers each
                                       ' passage by the boat's place in the first lap, so 201,
                                       ' fourth there, shows 4 and 202 shows 6.
                                       vu.Add(Colonne(f.DataGridView1, 1, Color.Cyan) & " / " & Colonne(f.DataGridView1, 2))
                                       f.FichierTXTToolStripMenuItem.PerformClick()
                                       ' Button4 moves to race 2, so nManche becomes 1 and column
                                       ' 1 shows COURSE2.
                                       f.Button4.PerformClick()
                                       vu.Add(nManche & " " & Colonne(f.DataGridView1, 1))
                                       f.CopierDansLePressePapierToolStripMenuItem.PerformClick()
                                       vu.Add(Clipboard.GetText())
                                   End Sub)

        ' The clipboard copy holds one sail per line, each ended by a line feed.
        Assert.Equal({COURSE1, "101 101 101 / 1 2 3 4 5 6 1 2 3 4 5 1 2 6 3 4 5 6", "1 " & COURSE2, COURSE2.Replace(" ", vbLf) & vbLf}, vu)
        ' The exported file holds race 1 with a tab after each sail; TrimStart drops a byte order
        ' mark that may precede the first line.
        Assert.Equal(COURSE1.Split(" "c).Select(Function(v) v & vbTab), File.ReadAllLines(fichier).Select(Function(l) l.TrimStart(ChrW(&HFEFF))))
    End Sub

    <Fact>
    Public Sub LaVueTourParTourRangeLesVoilesParTourSurligneUneVoileEtSeCopie()
        Dim vu As New List(Of String)
        Ouvrir(Forms.tourpartour, Sub(d)
                                      Dim t = DirectCast(d, tourpartour)
                                      Dim g = t.DataGridView1
                                      ' Each lap column is expected to list the six boats in the
                                      ' same order for the three laps of race 1.
                                      vu.Add(String.Join(" | ", Enumerable.Range(1, g.ColumnCount - 1).Select(Function(c) Colonne(g, c))))
                                      ' Column 2, row 5 holds 202; OnCellMouseClick is protected,
                                      ' so reflection raises the right click without a real mouse.
                                      Dim clic As New DataGridViewCellMouseEventArgs(2, 5, 0, 0, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
                                      GetType(DataGridView).GetMethod("OnCellMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {clic})
                                      ' The right click is expected to highlight 202 in Aqua
                                      ' across the three lap columns.
                                      vu.Add(String.Join(" ", Enumerable.Range(1, 3).Select(Function(c) Colonne(g, c, Color.Aqua))))
                                      t.CopierLeTableauPourCollerDansUneApplicationWindowsToolStripMenuItem.PerformClick()
                                      ' The third line of the copied table is expected to be row 1
                                      ' with 101 in each lap, tab-separated.
                                      vu.Add(Clipboard.GetText().Split(CChar(vbLf))(2))
                                      ' Button5 switches to race 2, whose two lap columns list 101
                                      ' 201 102 104 and 101 201 102.
                                      t.Button5.PerformClick()
                                      vu.Add(String.Join(" | ", Enumerable.Range(1, g.ColumnCount - 1).Select(Function(c) Colonne(g, c))))
                                  End Sub)

        Dim tour = "101 102 103 201 104 202"
        Assert.Equal({tour & " | " & tour & " | " & tour, "202 202 202", "1" & vbTab & "101" & vbTab & "101" & vbTab & "101" & vbTab,
                      "101 201 102 104 | 101 201 102"}, vu)
    End Sub

    <Fact>
    Public Sub UnPassageSupprimeInsereOuRemplaceSeDefaitDernierDAbord()
        Dim etats As New List(Of String)
        ' Deleting 103 leaves 17 passages, with 104 now in row 3.
        Feuille(1, 2).SupprimerToolStripMenuItem.PerformClick()             ' 103, 3rd passage
        etats.Add(Manche(0))
        ' 999 is refused with a box starting with it, and then the second input, 202, goes above
        ' 104.
        saisies.Enqueue("999") : saisies.Enqueue("202")                     ' 999 is no entrant of the group
        Feuille(1, 3).AudessusduNToolStripMenuItem.PerformClick()
        etats.Add(Manche(0))
        saisies.Enqueue("101")
        ' Row 4 holds 104 after that insertion, so 101 lands right after it.
        Feuille(1, 4).AudessousduNToolStripMenuItem.PerformClick()
        etats.Add(Manche(0))
        saisies.Enqueue("104")
        ' Row 0, the first 101, is replaced by 104.
        Feuille(1, 0).LenuméroséléctionnéToolStripMenuItem.PerformClick()
        etats.Add(Manche(0))
        For i = 1 To 4
            Feuille(1, 0).AnnulerDernièreOpérationToolStripMenuItem.PerformClick()
            etats.Add(Manche(0))
        Next

        Dim apres = {"101 102 201 104 202 101 102 103 201 104 101 102 202 103 201 104 202",
                     "101 102 201 202 104 202 101 102 103 201 104 101 102 202 103 201 104 202",
                     "101 102 201 202 104 101 202 101 102 103 201 104 101 102 202 103 201 104 202",
                     "104 102 201 202 104 101 202 101 102 103 201 104 101 102 202 103 201 104 202"}
        ' Eight states are expected: the four states in apres, then apres(2), apres(1) and
        ' apres(0) from the first three undos, and COURSE1 last.
        Assert.Equal(apres.Concat(apres.Reverse().Skip(1)).Concat({COURSE1}), etats)
        Assert.Contains(boites, Function(b) b.StartsWith("  999 "))
    End Sub

    <Fact>
    Public Sub SupprimerLeSeulPassageDUneMancheSupprimeLaMancheEtFaitRemonterLaSuivante()
        ' Race 2 holds only 104, and race 3 holds COURSE2.
        Pointer(1, "104") : Pointer(2, COURSE2)
        Feuille(1, 0).Button4.PerformClick()                                ' race 2
        ' Once race 2's only passage is deleted, race 3 is expected at index 1, index 2 is
        ' expected to be empty, and the sheet is expected to close.
        Feuille(1, 0).SupprimerToolStripMenuItem.PerformClick()

        Assert.Equal({COURSE1, COURSE2, ""}, {Manche(0), Manche(1), Manche(2)})
        Assert.False(Forms.feuillede100.Visible)
    End Sub

    <Fact>
    Public Sub UnRemplacementOuUneDisqualificationDansLaMancheOuLaCourseSeDefaitEnUneFois()
        ' Race 3 holds only 104, so disqualifying 104 from every race would leave it empty; the
        ' test expects that operation to be refused.
        Pointer(2, "104")
        ' A FINN, outside the group, sails 102 too and comes first in the entrants table: the LASER 102 moves to row 7.
        For c = 0 To 6 : inscrits(c, 7) = inscrits(c, 2) : Next
        inscrits(0, 7) = "7" : inscrits(3, 2) = "FINN"
        ' Races 1 and 2 have fewer than 100 passages, so rows 0 to 99 cover them; entrant 2's
        ' passages now point to row 7.
        For m = 0 To 1
            For p = 0 To 99
                If pointageManche(p, m, 0) = "2" Then pointageManche(p, m, 0) = "7"
            Next
        Next
        Dim etats As New List(Of String)
        ' Each operation records the three races after it and again after one undo, so every
        ' second state must equal the original.
        Dim faire = Sub(cellule As Integer, item As ToolStripMenuItem)
                        Feuille(1, cellule) : item.PerformClick()
                        etats.Add(Manche(0) & " / " & Manche(1) & " / " & Manche(2))
                        Feuille(1, 0).AnnulerDernièreOpérationToolStripMenuItem.PerformClick()
                        etats.Add(Manche(0) & " / " & Manche(1) & " / " & Manche(2))
                    End Sub
        Dim f = Feuille(1, 0)
        ' In race 1, row 0 is 101, row 1 is 102, row 3 is 201 and row 4 is 104.
        saisies.Enqueue("103") : faire(1, f.CenumérodanstoutelamancheToolStripMenuItem)   ' 102 by 103 in race 1
        faire(3, f.CeCharPourCetteMancheToolStripMenuItem)                               ' 201 out of race 1
        faire(4, f.CeCharPourTouteLesManchesToolStripMenuItem)                           ' 104, alone in race 3: refused
        faire(3, f.CeCharPourTouteLesManchesToolStripMenuItem)                           ' 201 out of every race
        saisies.Enqueue("202") : faire(0, f.CenumérodanstoutelacourseToolStripMenuItem)   ' 101 by 202 in every race

        Dim origine = COURSE1 & " / " & COURSE2 & " / 104"
        ' Ten states are expected; the refused 104 operation changes nothing, so both of its
        ' states are the original, and a box naming 104 is expected.
        Assert.Equal({COURSE1.Replace("102", "103") & " / " & COURSE2 & " / 104", origine,
                      COURSE1.Replace("201 ", "") & " / " & COURSE2 & " / 104", origine, origine, origine,
                      COURSE1.Replace("201 ", "") & " / " & COURSE2.Replace("201 ", "") & " / 104", origine,
                      COURSE1.Replace("101", "202") & " / " & COURSE2.Replace("101", "202") & " / 104", origine}, etats)
        Assert.Contains(boites, Function(b) b.Contains(" 104 "))
    End Sub

    <Fact>
    Public Sub LeControleDArriveeSignaleLeCharPointeDeuxFoisApresLeDernierPassageDuPremier()
        ' 101 finishes on the 12th passage; 202, lapped, is then scored twice in a row.
        Pointer(0, "101 102 103 201 104 202 101 102 103 201 104 101 102 103 201 104 202 202")
        ' Two boxes are expected: one naming 202, then the closing text made of two translated
        ' messages separated by a blank line.
        Feuille(1, 0).ControleArrivee()

        Assert.Equal(2, boites.Count)
        Assert.Contains(" 202 ", boites(0))
        Assert.Equal(trans("ControleTerm") & vbNewLine & vbNewLine & trans("PensezVerifPremPasTour"), boites(1))
    End Sub
End Class
