Imports System.Drawing
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

' The spreadsheet exports (results, sheet of 100, lap view) and the import of a results file,
' run as the windows run them. A timer accepts the save/open dialogs and the closing messages.
Public Class GemBoxExportTests
    Implements IDisposable

    ''' <summary>
    ''' UI timer, started only while Run's action executes. Its ticks are dispatched by the message
    ''' loop of whatever modal dialog the action opens, so it can answer that dialog while act() is
    ''' still blocked inside ShowDialog.
    ''' </summary>
    Private WithEvents closer As New Timer With {.Interval = 150}
    ''' <summary>
    ''' The project's default form instances, so each test drives the same resultats, feuillede100,
    ''' tourpartour and Inscriptions objects that the exporting code reaches through My.Forms.
    ''' </summary>
    Private ReadOnly fm As Global.WindowsApplication1.My.MyProject.MyForms = Global.WindowsApplication1.My.MyProject.Forms
    ''' <summary>
    ''' Every path that Run returned; Dispose deletes those that still exist, so exports don't pile
    ''' up across tests.
    ''' </summary>
    Private ReadOnly written As New List(Of String)
    Private ReadOnly journal As New GardeJournal

    Public Sub New()
        Global.WindowsApplication1.My.Settings.LanceAutoApp = False
        ' CreateDirectory does nothing when the folder already exists, so this is safe to repeat
        ' for every test instance.
        Directory.CreateDirectory(Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "WP-data"))
        ' Three entrants of class FW, two races: 1-2-3 then 3-1-2.
        Array.Clear(inscrits, 0, inscrits.Length)
        ' The arrays are shared globals that persist between tests, so each test instance starts
        ' from an empty list, scoring and group table.
        Array.Clear(pointageManche, 0, pointageManche.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        ' The exports write this header; the club lands in A1, which several tests check through
        ' Text(sh, 0, 0).
        laCompet = New competition With {.club = "CV Test", .ville = "Brest", .nom = "Coupe", .titre = "Finale"}
        ' The date parts and NomFichierSeul feed the exported header and file name; nGroupe 0
        ' selects the group set up in groupeClasses(0, ...), and rule 0 is the default scoring.
        an = "2024" : mois = "05" : jour = "12" : NomFichierSeul = "gemboxtest" : nGroupe = 0 : optRegleChar = 0
        groupeClasses(0, 0) = "FW"
        Dim e = {({"DUPONT", "Jean", "F12", "CV Brest", "2"}), ({"MARTIN", "Anne", "F7", "CV Nantes", ""}), ({"DURAND", "Luc", "F31", "CV Brest", ""})}
        For i = 1 To 3
            ' inscrits(field, slot) with slots from 1. Fields are 0 number, 1 name, 2 first name,
            ' 3 class, 4 category, 5 sail number, 6 club and 7 the last value of each row of e.
            inscrits(0, i) = CStr(i) : inscrits(1, i) = e(i - 1)(0) : inscrits(2, i) = e(i - 1)(1)
            inscrits(3, i) = "FW" : inscrits(4, i) = "Senior" : inscrits(5, i) = e(i - 1)(2)
            inscrits(6, i) = e(i - 1)(3) : inscrits(7, i) = e(i - 1)(4)
        Next
        Dim ordre = {"1", "2", "3", "3", "1", "2"}
        For k = 0 To 5
            ' pointageManche(passage, race, group) holds entrant numbers in crossing order. k Mod
            ' 3 is the passage and k \ 3 the race, so k = 4 puts "1" at passage 1 of race 1.
            pointageManche(k Mod 3, k \ 3, 0) = ordre(k)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopped first so that no late tick presses a button on a form opened after the test.
        closer.Stop()
        For Each f In written
            If File.Exists(f) Then File.Delete(f)
        Next
        journal.Dispose()
    End Sub

    ' Accepts the modal window on top (file dialog or message box).
    Private Sub closer_Tick(sender As Object, e As EventArgs) Handles closer.Tick
        ' Takes the last modal form in OpenForms, which is the dialog that Show/ShowDialog opened
        ' most recently over the others.
        Dim top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
        If top Is Nothing Then Return
        ' Pressing AcceptButton confirms Save/Open/OK; a form without one is simply closed.
        If top.AcceptButton IsNot Nothing Then top.AcceptButton.PerformClick() Else top.Close()
    End Sub

    ''' <summary>
    ''' act runs synchronously and only returns once the closer has dismissed every dialog it
    ''' opened. dialog must be the one the action saves or opens through, since its FileName is what
    ''' gets recorded and asserted to exist.
    ''' </summary>
    Private Function Run(act As Action, dialog As FileDialog) As String
        closer.Start()
        act()
        closer.Stop()
        written.Add(dialog.FileName)
        Assert.True(File.Exists(dialog.FileName), dialog.FileName)
        Return dialog.FileName
    End Function

    ''' <summary>
    ''' Snapshot of every taken slot (name non-empty) as fields 1 to 7 joined by "|". The number
    ''' (field 0) is left out and the list is sorted, so an import that renumbers or reorders the
    ''' slots still compares equal.
    ''' </summary>
    Private Shared Function Entrants() As List(Of String)
        Dim l As New List(Of String)
        For i = 1 To 250
            If inscrits(1, i) <> "" Then l.Add(String.Join("|", Enumerable.Range(1, 7).Select(Function(c) inscrits(c, i))))
        Next
        l.Sort()
        Return l
    End Function

    Private Shared Function Races() As String
        Dim s = ""
        For r = 0 To 1
            For p = 0 To 2
                ' Races are compared by sail number, not entrant number; with the setup this gives
                ' "F12 F7 F31 F31 F12 F7 ".
                s &= inscrits(5, CInt(pointageManche(p, r, 0))) & " "
            Next
        Next
        Return s
    End Function

    Private Shared Function Sheet(file As String) As ISheet
        Using fs As New FileStream(file, FileMode.Open, FileAccess.Read)
            ' The workbook is read whole in the HSSFWorkbook constructor, so the sheet stays
            ' usable after the stream closes.
            Return New HSSFWorkbook(fs).GetSheetAt(0)
        End Using
    End Function

    Private Shared Function Text(sh As ISheet, r As Integer, c As Integer) As String
        Dim cell = sh.GetRow(r)?.GetCell(c)
        If cell Is Nothing Then Return ""
        ' Numeric cells go through CStr so numbers compare as text; a missing row or cell reads as
        ' "".
        Return If(cell.CellType = CellType.Numeric, CStr(cell.NumericCellValue), cell.StringCellValue)
    End Function

    <Theory>
    <InlineData(0)>
    <InlineData(2)>
    Public Sub ResultsExportReadBackByImportGivesSameEntrantsRacesAndPenalties(regle As Integer)
        optRegleChar = regle ' under 2, Blokart, a race's winner scores 1 instead of 0
        ' Taken before the export because the import below must rebuild exactly this state from
        ' the file alone.
        Dim before = Entrants(), racesBefore = Races()
        ' The form is shown first since the export saves through its SaveFileDialog2.
        fm.resultats.Show()
        Dim file = Run(AddressOf resultatsXLS.XLSResultats, fm.resultats.SaveFileDialog2)
        fm.resultats.Close()
        Dim sh = Sheet(file)
        Assert.Equal("CV Test", Text(sh, 0, 0))
        ' Row 5, column K holds the translated Club header.
        Assert.Equal(trans("Club"), Text(sh, 4, 10))

        ' Emptying the state, and setting laCompet to Nothing, proves that entrants, races and the
        ' competition header all come back from the file.
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        laCompet = Nothing
        ' Preset name; the closer then accepts the Open dialog with it.
        fm.Inscriptions.OpenFileDialog1.FileName = file
        Run(AddressOf importerclassementwp.importerwp, fm.Inscriptions.OpenFileDialog1)

        Assert.Equal(before, Entrants())
        Assert.Equal(racesBefore, Races())
        Assert.Equal("Coupe", laCompet.nom)
    End Sub

    <Fact>
    Public Sub ResultsOdsExportIsReadBackAsOdsByTheEntrantsImportLibrary()
        fm.resultats.Show()
        Dim file = Run(AddressOf resultatsXLS.ODSResultats, fm.resultats.SaveFileDialog3)
        fm.resultats.Close()
        ' An ODS file is a zip whose mimetype entry names the format.
        Using z As New IO.Compression.ZipArchive(IO.File.OpenRead(file))
            Assert.Equal("application/vnd.oasis.opendocument.spreadsheet", New StreamReader(z.GetEntry("mimetype").Open()).ReadToEnd())
        End Using
        Dim ws = New Bytescout.XLS.XLSDocument(file).WorkBook.Worksheets(0)
        Assert.Equal("CV Test", CStr(ws.Cell("A1").Value))
        Assert.Equal(trans("Club"), CStr(ws.Cell("K5").Value))
    End Sub

    <Fact>
    Public Sub SheetOf100ExportHoldsTheGridCellByCell()
        fm.feuillede100.Show()
        ' The sheet-of-100 export saves through resultats' SaveFileDialog2, so that dialog is the
        ' one Run checks.
        Dim file = Run(AddressOf fm.feuillede100.ExporterVerExcelToolStripMenuItem.PerformClick, fm.resultats.SaveFileDialog2)
        Dim g = fm.feuillede100.DataGridView1
        Dim sh = Sheet(file)
        ' 12 columns by 25 rows; the headers sit on sheet row 4 and the data starts on row 5.
        For c = 0 To 11
            Assert.Equal(g.Columns(c).Name, Text(sh, 4, c))
            For r = 0 To 24
                ' "" & turns a Nothing grid value into "", matching the "" that Text returns for
                ' an empty cell.
                Assert.Equal("" & CStr(g.Item(c, r).Value), Text(sh, r + 5, c))
                Dim st = sh.GetRow(r + 5).GetCell(c).CellStyle
                Assert.Equal(BorderStyle.Thin, st.BorderLeft)
                Assert.Equal(BorderStyle.Thin, st.BorderBottom)
            Next
            ' NPOI widths are in 1/256 of a character, so 2560 is 10 characters.
            Assert.Equal(2560, sh.GetColumnWidth(c))
        Next
        fm.feuillede100.Close()
        Assert.Equal("CV Test", Text(sh, 0, 0))
        Assert.True(sh.GetRow(4).GetCell(0).CellStyle.GetFont(sh.Workbook).IsBold)
        ' Row height in twips: 450 is 22.5 points.
        Assert.Equal(CShort(450), sh.GetRow(10).Height)
        Assert.Equal(HorizontalAlignment.Right, sh.GetRow(0).GetCell(11).CellStyle.Alignment)
    End Sub

    <Fact>
    Public Sub LapViewExportHoldsTheGridCellByCell()
        pointageManche(3, 0, 0) = "2" : pointageManche(4, 0, 0) = "1"   ' race 1: F7 and F12 sail a second lap
        fm.tourpartour.Show()
        ' The lap view saves through Inscriptions.SaveFileDialog4.
        Dim file = Run(AddressOf fm.tourpartour.ExporterVerxExcelToolStripMenuItem.PerformClick, fm.Inscriptions.SaveFileDialog4)
        Dim g = fm.tourpartour.DataGridView1
        Dim sh = Sheet(file)
        Dim wb = CType(sh.Workbook, HSSFWorkbook)
        For c = 0 To g.ColumnCount - 1
            ' Headers on sheet row 5, then one data row per entrant from row 6.
            Assert.Equal(g.Columns(c).Name, Text(sh, 5, c))
            For r = 0 To 2
                Assert.Equal("" & CStr(g.Item(c, r).Value), Text(sh, r + 6, c))
                Dim st = sh.GetRow(r + 6).GetCell(c).CellStyle
                Dim back = g.Item(c, r).Style.BackColor
                ' The fill's palette index is resolved to RGB bytes and compared with the grid
                ' cell's back colour.
                Assert.Equal({back.R, back.G, back.B}, wb.GetCustomPalette().GetColor(st.FillForegroundColor).RGB)
                ' Only the first column is not bold.
                Assert.Equal(c > 0, st.GetFont(wb).IsBold)
                Assert.Equal(BorderStyle.Thin, st.BorderTop)
            Next
        Next
        fm.tourpartour.Close()
        ' The race label goes to L2, right-aligned.
        Assert.Equal(trans("Manche:") & " 1", Text(sh, 1, 11))
        Assert.Equal(HorizontalAlignment.Right, sh.GetRow(1).GetCell(11).CellStyle.Alignment)
    End Sub
End Class
