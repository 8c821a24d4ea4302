' Builds and serves a paged tally sheet of up to 100 entries per page for the current race
' (nManche) and class group (nGroupe). MarquagePremier fills the shared listeFeuille100 table, one
' row per tally with sail number, position and lap count, then lays one page of it out as 25 grid
' rows of four entries each. Option, colour and search events redraw the current page through
' afficherfeuille100 or recolour cells. ControleArrivee reads listeFeuille100 as MarquagePremier
' left it, so it needs a prior layout. The text, clipboard and spreadsheet exports read the
' tallies or grid for the same race and group. Option Compare Text makes string comparisons and
' Like in this file case-insensitive.
Option Compare Text

Imports GemBox.Spreadsheet

Partial Public Class feuillede100
    Inherits System.Windows.Forms.Form

    Public Sub MarquagePremier(ByVal page As Integer)


        ' nManche and numPageFeuille100 are zero-based, so the labels add one; the class label
        ' joins all ten slots of the group's row, including empty ones.
        Label2.Text = trans("Manche:") & " " & nManche + 1
        Label1.Text = trans("Classe(s):") & " " & groupeClasses(nGroupe, 0) & "  " & groupeClasses(nGroupe, 1) & "  " & groupeClasses(nGroupe, 2) & "  " & groupeClasses(nGroupe, 3) & "  " & groupeClasses(nGroupe, 4) & "  " & groupeClasses(nGroupe, 5) & "  " & groupeClasses(nGroupe, 6) & "  " & groupeClasses(nGroupe, 7) & "  " & groupeClasses(nGroupe, 8) & "  " & groupeClasses(nGroupe, 9)
        Label7.Text = trans("Manche") & " " & nManche + 1
        Label6.Text = trans("Page") & " " & numPageFeuille100 + 1

        ' ReDim without Preserve empties both tables on every call; the loop below reads them only
        ' after pointage.classementPermanent has run for each entry.
        ReDim classeManche(250)
        ReDim compteTours(250, 19)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim te, co, ple, ti As String
        Dim tablo1() As String
        Dim tablo2() As String
        Dim tablo3() As String
        Dim decalpage As Integer

        DataGridView1.Rows.Clear()

        ' The grid is four identical blocks of three columns (rank, sail number, extra value), so
        ' one screen row shows four entries.
        With DataGridView1
            .ColumnCount = 12
            .Columns(0).Name = trans("Rang")
            .Columns(0).Width = 40
            .Columns(1).Name = trans("Num")
            .Columns(1).Width = 70
            .Columns(1).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(1).DefaultCellStyle.BackColor = Color.AliceBlue
            .Columns(2).Width = 40
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(2).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(3).Name = trans("Rang")
            .Columns(3).Width = 40
            .Columns(4).Name = trans("Num")
            .Columns(4).Width = 70
            .Columns(4).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(4).DefaultCellStyle.BackColor = Color.AliceBlue
            .Columns(5).Width = 40
            .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(5).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(6).Name = trans("Rang")
            .Columns(6).Width = 40
            .Columns(7).Name = trans("Num")
            .Columns(7).Width = 70
            .Columns(7).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(7).DefaultCellStyle.BackColor = Color.AliceBlue
            .Columns(8).Width = 40
            .Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(8).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(9).Name = trans("Rang")
            .Columns(9).Width = 40
            .Columns(10).Name = trans("Num")
            .Columns(10).Width = 70
            .Columns(10).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(10).DefaultCellStyle.BackColor = Color.AliceBlue
            .Columns(11).Width = 40
            .Columns(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(11).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(1).DataGridView.EditMode = DataGridViewEditMode.EditOnEnter
            .Columns(1).DefaultCellStyle.ForeColor = Color.Red
            .Columns(4).DefaultCellStyle.ForeColor = Color.Red
            .Columns(7).DefaultCellStyle.ForeColor = Color.Red
            .Columns(10).DefaultCellStyle.ForeColor = Color.Red
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With

        ' The third column of each block depends on the display mode: blank for RadioButton1, laps
        ' in green for RadioButton2, position in orange for RadioButton3.
        If RadioButton1.Checked Then
            With DataGridView1
                .Columns(2).Name = Nothing
                .Columns(5).Name = Nothing
                .Columns(8).Name = Nothing
                .Columns(11).Name = Nothing
            End With
        End If
        If RadioButton2.Checked Then
            With DataGridView1
                .Columns(2).Name = trans("Tours")
                .Columns(5).Name = trans("Tours")
                .Columns(8).Name = trans("Tours")
                .Columns(11).Name = trans("Tours")
                .Columns(2).DefaultCellStyle.ForeColor = Color.Green
                .Columns(5).DefaultCellStyle.ForeColor = Color.Green
                .Columns(8).DefaultCellStyle.ForeColor = Color.Green
                .Columns(11).DefaultCellStyle.ForeColor = Color.Green
            End With
        End If
        If RadioButton3.Checked Then
            With DataGridView1
                .Columns(2).Name = trans("Place")
                .Columns(5).Name = trans("Place")
                .Columns(8).Name = trans("Place")
                .Columns(11).Name = trans("Place")
                .Columns(2).DefaultCellStyle.ForeColor = Color.DarkOrange
                .Columns(5).DefaultCellStyle.ForeColor = Color.DarkOrange
                .Columns(8).DefaultCellStyle.ForeColor = Color.DarkOrange
                .Columns(11).DefaultCellStyle.ForeColor = Color.DarkOrange
            End With
        End If

        ' Disabling sorting keeps rows in rank layout; the highlight loop below depends on that
        ' layout and reads each rank back from column m-1.
        For k = 0 To 11
            DataGridView1.Columns(k).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        DataGridView1.EditMode = DataGridViewEditMode.EditOnEnter

        nbCompte = nbPointagesSurManche(nManche, nGroupe)
        ' Clamps the page to the last one holding data: with 230 tallies the highest page is
        ' (229)\100 = 2, so a request for page 5 shows page 2.
        If page > (nbCompte - 1) \ 100 Then
            page = (nbCompte - 1) \ 100
        End If

        ' Rounds the row count up to whole pages so every index the 25x4 layout reads exists: 230
        ' tallies give bounds 0..300 and blank rows after 229.
        ReDim listeFeuille100((((nbCompte - 1) \ 100) + 1) * 100, 2)
        ' For each tally, column 0 holds the sail number, column 1 the 1-based place where the
        ' entry sits in classeManche, and column 2 its lap count for this race. If the entry
        ' appears more than once, the last match wins.
        For i = 0 To nbCompte - 1
            listeFeuille100(i, 0) = inscrits(5, pointageManche(i, nManche, nGroupe))
            pointage.classementPermanent(pointageManche(i, nManche, nGroupe))
            For j = 0 To classeManche.GetUpperBound(0)
                If classeManche(j) = pointageManche(i, nManche, nGroupe) Then
                    listeFeuille100(i, 1) = j + 1
                    listeFeuille100(i, 2) = compteTours(classeManche(j), nManche)
                End If
            Next
        Next

        ' Page offset: on page 1 (second page), row l = 0 shows ranks 101, 126, 151 and 176, taken
        ' from table rows 100, 125, 150 and 175.
        decalpage = 100 * page
        For l = 0 To 24
            te = Nothing
            co = Nothing
            ple = Nothing
            ti = Nothing
            If RadioButton1.Checked Then
                ' te, co, ple and ti are Nothing here, so the third column of every block stays
                ' empty in this mode.
                tablo1 = {l + 1 + decalpage, listeFeuille100(l + decalpage, 0), te, l + 26 + decalpage, listeFeuille100(l + 25 + decalpage, 0), co, l + 51 + decalpage, listeFeuille100(l + 50 + decalpage, 0), ple, l + 76 + decalpage, listeFeuille100(l + 75 + decalpage, 0), ti}
                DataGridView1.Rows.Add(tablo1)
            End If
            If RadioButton2.Checked Then
                tablo2 = {l + 1 + decalpage, listeFeuille100(l + decalpage, 0), listeFeuille100(l + decalpage, 2), l + 26 + decalpage, listeFeuille100(l + 25 + decalpage, 0), listeFeuille100(l + 25 + decalpage, 2), l + 51 + decalpage, listeFeuille100(l + 50 + decalpage, 0), listeFeuille100(l + 50 + decalpage, 2), l + 76 + decalpage, listeFeuille100(l + 75 + decalpage, 0), listeFeuille100(l + 75 + decalpage, 2)}
                DataGridView1.Rows.Add(tablo2)
            End If
            If RadioButton3.Checked Then
                tablo3 = {l + 1 + decalpage, listeFeuille100(l + decalpage, 0), listeFeuille100(l + decalpage, 1), l + 26 + decalpage, listeFeuille100(l + 25 + decalpage, 0), listeFeuille100(l + 25 + decalpage, 1), l + 51 + decalpage, listeFeuille100(l + 50 + decalpage, 0), listeFeuille100(l + 50 + decalpage, 1), l + 76 + decalpage, listeFeuille100(l + 75 + decalpage, 0), listeFeuille100(l + 75 + decalpage, 1)}
                DataGridView1.Rows.Add(tablo3)
            End If
        Next
        ' When checked, every displayed entry whose place matches 1 gets its rank, number and
        ' extra cells shown in cyan.
        If CheckBox1.Checked Then
            For l = 0 To 24
                For m = 1 To 10 Step 3
                    ' m runs 1, 4, 7, 10, the number columns. The rank in column m-1 minus one
                    ' gives the table row; for example, rank 27 reads listeFeuille100(26, 1).
                    If listeFeuille100(CInt(DataGridView1.Item(m - 1, l).Value) - 1, 1) Like 1 Then
                        DataGridView1.Item(m, l).Style.BackColor = Color.Cyan
                        DataGridView1.Item(m, l).Style.ForeColor = Color.Black
                        DataGridView1.Item(m + 1, l).Style.BackColor = Color.Cyan
                        DataGridView1.Item(m + 1, l).Style.ForeColor = Color.Black
                        DataGridView1.Item(m - 1, l).Style.BackColor = Color.Cyan
                        DataGridView1.Item(m - 1, l).Style.ForeColor = Color.Black
                    End If
                Next
            Next

        End If
        ' These run after the rows exist because they recolour cells of the finished grid;
        ' RecherchePlaceTour reapplies the current gold search highlight.
        RechercheVoile()
        RecherchePlaceTour()
        gestionfleches()
    End Sub
    ''' <summary>
    ''' Finds the tally range after the last entry placed 1 and before the first row with no lap
    ''' value. It then reports each sail number that occurs twice or more in that range, one message
    ''' per matching pair.
    ''' </summary>
    Public Sub ControleArrivee()
        Dim premiereLigne As Integer
        Dim derniereLigne As Integer
        Dim Hor2 As Integer
        Dim LeD, LeH As Integer
        ' derniereLigne is the first row whose lap column equals Nothing; if none is found it
        ' stays 0.
        For LeD = 0 To listeFeuille100.GetUpperBound(0)
            If listeFeuille100(LeD, 2) = Nothing Then
                derniereLigne = LeD
                Exit For
            End If

        Next
        ' Scans backwards from that row for the nearest entry whose place matches 1; checking
        ' starts on the row after it. If none is found, premiereLigne stays 0.
        For LeD = derniereLigne To 0 Step -1
            If listeFeuille100(LeD, 1) Like 1 Then
                premiereLigne = LeD + 1
                Exit For
            End If
        Next
        ' Hor2 moves in step with LeD, so each entry is compared with every later entry.
        Hor2 = premiereLigne + 1
        For LeD = premiereLigne To derniereLigne
            For LeH = Hor2 To derniereLigne
                If listeFeuille100(LeD, 0) Like listeFeuille100(LeH, 0) Then
                    MsgBox(trans("LeChar") & " " & listeFeuille100(LeD, 0) & " " & trans("estPointe2FoisApresPrem"))
                End If
            Next LeH
            Hor2 = Hor2 + 1
        Next LeD
        ' The closing message appears whether or not duplicates were found.
        MsgBox(trans("ControleTerm") & vbNewLine & vbNewLine & trans("PensezVerifPremPasTour"))
    End Sub

    ''' <summary>
    ''' Each display option redraws the current page so the grid reflects the new setting.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        afficherfeuille100(numPageFeuille100)
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both the button being cleared and the one being set, so switching
    ''' mode redraws the page twice.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        afficherfeuille100(numPageFeuille100)
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        afficherfeuille100(numPageFeuille100)
    End Sub
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        afficherfeuille100(numPageFeuille100)
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ControleArrivee()
    End Sub

    ''' <summary>
    ''' Scans only the extra-value columns 2, 5, 8 and 11 of all 25 rows and colours gold the cells
    ''' matching CherchePlace.
    ''' </summary>
    Public Sub RecherchePlaceTour()
        Dim i As Integer
        Dim j As Integer
        For i = 0 To 24
            For j = 2 To 11 Step 3
                Dim valeur As String = CStr(DataGridView1(j, i).Value)
                ' CStr of an empty cell gives Nothing, which the test skips; CherchePlace is read
                ' as a Like pattern, so * or ? in it act as wildcards.
                If valeur IsNot Nothing AndAlso valeur Like CherchePlace Then
                    DataGridView1(j, i).Style.BackColor = Color.Gold
                    DataGridView1(j, i).Style.ForeColor = Color.Black
                End If
            Next
        Next
    End Sub

    Private Sub ChercherToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChercherToolStripMenuItem1.Click
        ' Takes the current cell's value as the new search value. Earlier gold cells are not
        ' cleared here, so they stay until the page is redrawn.
        CherchePlace = CStr(DataGridView1.CurrentCell.Value)
        RecherchePlaceTour()
    End Sub


    Private Sub AnnulerDernièreOpérationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnulerDernièreOpérationToolStripMenuItem.Click
        RetablirAnnulF100()
    End Sub

    Private Sub AnnulationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnulationToolStripMenuItem.Click
        composermessageannulationF100()
    End Sub

    ''' <summary>
    ''' Writes one sail number per line, in tally order, each followed by the character whose code
    ''' is separateur. The file is overwritten and encoded in the system's default ANSI code page.
    ''' </summary>
    Private Sub ExporterF100TXT(ByVal separateur As Integer, ByVal fichierchoisi As String)
        Dim Chauf As String
        Dim t As Integer
        ' MesureListemanche runs first because numeroSuivant, which sets the loop bound, is read
        ' right after it. With numeroSuivant = 31, t runs 0..29 and writes 30 lines.
        pointage.MesureListemanche()
        Try
            Dim reponse As New IO.StreamWriter(fichierchoisi, False, System.Text.Encoding.Default)
            For t = 0 To pointage.numeroSuivant - 2
                Chauf = inscrits(5, pointageManche(t, nManche, nGroupe))
                reponse.WriteLine(Chauf & Chr(separateur))
            Next
            reponse.Close()
            MsgBox(trans("ExportTerm") & vbLf & trans("Fichier") & " " & fichierchoisi, MsgBoxStyle.Information)
            Call enregistrererreurs.LogMessages(Now & " " & trans("ExportListInscrFic") & " " & fichierchoisi)
            Call resultatsXLS.TryToDisplayGeneratedFile(fichierchoisi)
        Catch E As Exception
            MsgBox(trans("PbExport") & " " & E.Message, MsgBoxStyle.Critical)
            listedeserreurs(E.Message, "ExportF100XLS")
        End Try
        Exit Sub
    End Sub

    Private Sub FichierTXTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FichierTXTToolStripMenuItem.Click
        Dim fichierchoisi As String
        Dim nomF As String
        Dim verif As Integer
        nomF = nomFichierSeul & " - " & trans("Pointage") & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("manche") & " " & nManche + 1
        ' The dialog belongs to the Inscriptions form and starts in a WP-data folder under My
        ' Documents, with a name built from the class and 1-based race number.
        Inscriptions.SaveFileDialog3.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
        Inscriptions.SaveFileDialog3.FileName = nomF
        verif = Inscriptions.SaveFileDialog3.ShowDialog()
        ' vbCancel has the same value as DialogResult.Cancel, so this test matches a cancelled
        ' dialog.
        If verif = vbCancel Then Exit Sub
        fichierchoisi = Inscriptions.SaveFileDialog3.FileName
        ' 9 is the tab character code, so each line ends with a tab after the sail number.
        ExporterF100TXT(9, fichierchoisi)
        Exit Sub
    End Sub

    Private Sub CopierDansLePressePapierToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopierDansLePressePapierToolStripMenuItem.Click
        copierf100()
    End Sub
    ''' <summary>
    ''' Copies the current race and group's sail numbers to the clipboard as text, one per line
    ''' separated by line feeds, in tally order.
    ''' </summary>
    Public Sub copierf100()
        Dim Chauf As String
        Dim t As Integer
        Dim separateur As Integer
        Try
            Clipboard.Clear()
            Chauf = Nothing
            separateur = 9
            Dim dataObj As New DataObject
            dataObj = CType(Clipboard.GetDataObject(), DataObject)
            pointage.MesureListemanche()
            For t = 0 To pointage.numeroSuivant - 2
                ' Chauf starts as Nothing, and concatenation treats it as empty, so the first
                ' number is not preceded by a separator.
                Chauf = Chauf & inscrits(5, pointageManche(t, nManche, nGroupe)) & vbLf
            Next
            Clipboard.SetDataObject(Chauf)
            MsgBox(trans("LesResAffCopPressPap"), MsgBoxStyle.Information)
        Catch E As Exception
            MsgBox(trans("PbExport") & " " & E.Message, MsgBoxStyle.Critical)
            listedeserreurs(E.Message, "ExportF100clipboard")
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' The save button is hidden while the save runs and shown again afterwards.
    ''' </summary>
    Private Sub TSBenregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBenregistrer.Click
        TSBenregistrer.Visible = False
        identitecompet.SauvegardeSurDemande()
        TSBenregistrer.Visible = True
    End Sub


    Private Sub ExporterVerExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExporterVerExcelToolStripMenuItem.Click
        Dim nomF As String
        Dim verif As DialogResult
        ' Unlike the text export, this file name also carries the 1-based page number of the
        ' displayed page.
        nomF = nomFichierSeul & " - " & trans("Pointage") & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("manche") & " " & nManche + 1 & " " & trans("page") & " " & numPageFeuille100 + 1
        resultats.SaveFileDialog2.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
        resultats.SaveFileDialog2.FileName = nomF
        verif = resultats.SaveFileDialog2.ShowDialog()
        If verif = DialogResult.Cancel Then Exit Sub
        ExportF100XLS(resultats.SaveFileDialog2.FileName)
    End Sub

    ''' <summary>
    ''' Creates a new workbook with one sheet named by trans("Feuil100WP"), fills it through
    ''' XLSFeuille100 and makes it active by the same name. It then saves, reports, logs and opens
    ''' the file, and reports and logs any exception.
    ''' </summary>
    Private Sub ExportF100XLS(ByVal nomXLS As String)
        Try
            Dim ef100 As New ExcelFile
            Dim wsf100 As ExcelWorksheetCollection = ef100.Worksheets
            XLSFeuille100(wsf100.Add(trans("Feuil100WP")))
            wsf100.ActiveWorksheet = wsf100(trans("Feuil100WP"))
            ' A name from the OpenOffice Calc dialog ends in .ods and gets that format; any other
            ' name gets the legacy binary .xls format.
            If nomXLS.EndsWith(".ods", StringComparison.OrdinalIgnoreCase) Then ef100.SaveOds(nomXLS) Else ef100.SaveXls(nomXLS)
            MsgBox(trans("ExportTerm") & vbLf & trans("Fichier") & " " & nomXLS, MsgBoxStyle.Information)
            Call enregistrererreurs.LogMessages(Now & " " & trans("ExportFeuil100Fic") & " " & nomXLS)
            Call resultatsXLS.TryToDisplayGeneratedFile(nomXLS)
        Catch E As Exception
            MsgBox(trans("PbExport") & " " & E.Message, MsgBoxStyle.Critical)
            listedeserreurs(E.Message, "ExportF100XLS")
        End Try
        Exit Sub
    End Sub

End Class
