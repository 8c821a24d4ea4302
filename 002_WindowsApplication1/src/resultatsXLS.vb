Option Compare Text
Option Explicit On
Imports System.IO
Imports System.Drawing
Imports GemBox.Spreadsheet

Module resultatsXLS
    ''' <summary>
    ''' Builds the file name, asks where to save, fills one sheet for the standings selected on the
    ''' form, saves it, then logs and opens it. Each sheet builder logs its errors and passes them on,
    ''' so a partly filled sheet is not saved and the export is reported as failed.
    ''' </summary>
    Sub XLSResultats()
        ' procedure appelée par resultats.vb
        ' Declaration des variables
        Dim workBooks As ExcelFile
        Dim nomClassement As String
        Dim nomSortieXls As String
        Dim workSheets As ExcelWorksheetCollection
        Dim monDialog As DialogResult

        Try
            workBooks = New ExcelFile
            ' Create a new Worksheet
            workSheets = workBooks.Worksheets

            nomClassement = Nothing
            Select Case QuelClassement()
                Case "GeneralIndividuel"
                    nomClassement = NomFichierSeul + "_" + trans("Indiv")
                Case "GeneralEquipes"
                    nomClassement = NomFichierSeul + "_" + trans("Equip")
                Case "Manche"
                    nomClassement = NomFichierSeul + "_" + trans("Manche") + " " + CStr(QuelleMancheAffichee())
            End Select
            ' le seul moyen de choisir le titre du fichier est 'par sauvegarde
            ' il est sauvé d'office dans la racine M D R comme est passé le repertoire initial en propriété du sauvedialog
            resultats.SaveFileDialog2.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
            resultats.SaveFileDialog2.FileName = nomClassement
            monDialog = resultats.SaveFileDialog2.ShowDialog()
            ' Only Cancel stops the export; any other dialog result goes on to write the file.
            If monDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            Else
                nomSortieXls = resultats.SaveFileDialog2.FileName   ' choisi par l'arbitre
                Select Case QuelClassement()
                    Case "GeneralIndividuel"
                        XLSClassementIndividuel(workSheets.Add(trans("ResultWP")))
                    Case "GeneralEquipes"
                        XLSClassementEquipes(workSheets.Add(trans("ResultWP")))
                    Case "Manche"
                        XLSClassementManche(workSheets.Add(trans("ResultWP")))
                End Select
                ' The sheet is looked up by the same translated name it was added with; the two
                ' must stay identical.
                workSheets.ActiveWorksheet = workSheets(trans("ResultWP"))
                workBooks.SaveXls(nomSortieXls)
                MsgBox(trans("ExportTerm") + vbLf + trans("Fichier:") + " " + nomSortieXls, MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
                LogMessages(Now() + " " + trans("ExportResultIndFic") + " " + nomSortieXls)
                ' et on affiche le fichier dans excel ou dans openoffice
                TryToDisplayGeneratedFile(nomSortieXls)
            End If
        Catch exc As Exception
            ' This message leaves out the exception text and nothing is logged here, unlike in
            ' ODSResultats.
            MsgBox(trans("PbExport") + " " + trans("LeFicPeutEtreIncorrect"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Sub XLSClassementIndividuel(ByVal ws As ExcelWorksheet)
        Dim i, ligne, j, col, nbManches, nbCol, tInd, totalForm As Integer
        Dim leTotal As String
        ' on cree les colonnes rapidement à la volee en countant la prog
        Try
            EnteteFeuilleXLS(ws)
            ' Four fixed columns (A to D), one per round, then five trailing columns (Total,
            ' Penal., Classe, Categorie, Club), hence 9 + rounds. With 6 rounds nbCol is 15, Total
            ' lands at index 10 ("K") and Club at index 14 ("O").
            nbCol = 9 + nombreManches

            'identification du nombre de columns du datagrid.
            totalForm = resultats.DataGridViewResultats.Columns.Count
            With ws
                .Cells("A" + CStr(5)).Value = trans("Place")
                .Cells("B" + CStr(5)).Value = trans("Num")
                .Cells("C" + CStr(5)).Value = trans("Prenom")
                .Cells("D" + CStr(5)).Value = trans("Nom")
                For tInd = 1 To nombreManches
                    ' Round t goes in column index t + 3, so round 1 is in "E". Chr gives a single
                    ' letter, so this only works while the rounds fit before "Z".
                    .Cells(Chr(tInd + Asc("D")) + CStr(5)).Value = " m " + CStr(tInd) + " "
                Next tInd

                leTotal = colExcel(nbCol - 5) + CStr(5)
                .Cells(colExcel(nbCol - 5) + CStr(5)).Value = trans("Total")
                .Cells(colExcel(nbCol - 4) + CStr(5)).Value = trans("Penal.")
                .Cells(colExcel(nbCol - 3) + CStr(5)).Value = trans("Classe")
                .Cells(colExcel(nbCol - 2) + CStr(5)).Value = trans("Categorie")
                .Cells(colExcel(nbCol - 1) + CStr(5)).Value = trans("Club")

            End With    'ws
            For ligne = 0 To nombreAClasser - 1
                With ws
                    .Cells("A" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(0, ligne).Value
                    .Cells("B" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(1, ligne).Value
                    .Cells("C" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(2, ligne).Value
                    .Cells("D" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(3, ligne).Value

                    For j = 1 To nombreManches
                        ' 68 is the character code of "D", the same offset as the round headers
                        ' above, so each value lands under its own header.
                        .Cells(Chr(j + 68) + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(3 + j, ligne).Value
                    Next j

                    ' The grid is read by position: its last three columns are taken as total,
                    ' penalty and club, whatever the number of rounds.
                    .Cells(colExcel(nbCol - 5) + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(totalForm - 3, ligne).Value
                    .Cells(colExcel(nbCol - 5) + CStr(ligne + 6)).Style.Font.Weight = 700   ' total en bold.
                    .Cells(colExcel(nbCol - 4) + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(totalForm - 2, ligne).Value
                    ' Class and category come from inscrits, not from the grid. This assumes row
                    ' ligne of compilManches describes the same competitor as row ligne of the
                    ' grid.
                    .Cells(colExcel(nbCol - 3) + CStr(ligne + 6)).Value = inscrits(3, compilManches(ligne, 0))
                    .Cells(colExcel(nbCol - 2) + CStr(ligne + 6)).Value = inscrits(4, compilManches(ligne, 0))
                    .Cells(colExcel(nbCol - 1) + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(totalForm - 1, ligne).Value ' club

                End With    ' ws
            Next ligne
            ' trace des cellules si ligne rouge
            For i = 0 To nombreAClasser - 1
                For j = 1 To nombreManches
                    If resultats.DataGridViewResultats(3 + j, i).Style.ForeColor = Color.Red Then
                        ws.Cells(colExcel(j + 3) + CStr(i + 6)).Style.Font.Color = Color.Red
                    End If
                Next j
            Next i
            ' les quadrillages
            For i = 0 To nbCol - 1
                ' Integer cell and row indexes are 0-based, while the "A5" style addresses are
                ' 1-based. Index 4 is the header row "A5", and nombreAClasser + 4 is the last data
                ' row.
                For ligne = 4 To nombreAClasser + 4
                    ws.Cells(ligne, i).Style.Borders.SetBorders(MultipleBorders.Top Or MultipleBorders.Bottom, Color.Black, LineStyle.Thin)
                Next ligne
            Next i

            ' on met un format general
            ws.Rows(4).Style.Font.Weight = 700       ' fonte en gras pour tout
            ' on remonte toute la page
            For ligne = 4 To nombreAClasser + 4
                With ws
                    .Rows(ligne).Style.VerticalAlignment = VerticalAlignmentStyle.Center
                    .Rows(ligne).Style.HorizontalAlignment = HorizontalAlignmentStyle.Center
                    ' Row height and font size are in twentieths of a point here: 25 * 18 gives
                    ' 22.5 pt rows, and a size of 200 is 10 pt.
                    .Rows(ligne).Height = 25 * 18
                    .Rows(ligne).Style.Font.Name = "arial"
                End With    ' ws
            Next ligne
            ' on ajuste
            For i = 0 To nbCol - 1
                ws.Columns(i).AutoFit()
            Next i
            ' This must come after the AutoFit loop or it would be overwritten. The width is in
            ' 1/256 of a character, so 1792 is 7 characters.
            ws.Columns(0).Width = 1792
            ' Data rows end at index nombreAClasser + 4, so the signature goes on the first row
            ' below the table.
            SignatureXLS(ws, nombreAClasser + 5, 0)
        Catch exc As Exception
            enregistrevenement(trans("PbCreaFicResInd") + " " + exc.Message)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Maps a 0-based column index to its letter name: 0 to 25 give "A" to "Z", and 26 and up give
    ''' "A" plus a second letter, so 30 gives "AE". Only indexes 0 to 51 produce letters.
    ''' </summary>
    Function colExcel(ByVal col As Integer) As String
        If col < 26 Then
            colExcel = Chr(col + Asc("A"))
        Else
            colExcel = "A" + Chr(col + Asc("A") - 26)
        End If
    End Function

    Sub XLSClassementEquipes(ByVal ws As ExcelWorksheet)
        Dim j, ligne, col As Integer

        Try
            EnteteFeuilleXLS(ws)
            ' on cree les colonnes rapidement à la volee en countant la prog
            With ws
                .Cells("B" + CStr(5)).Value = trans("Place")
                .Cells("C" + CStr(5)).Value = trans("Club")
                .Cells("D" + CStr(5)).Value = trans("Points")
            End With    'ws

            ' The grid's last row is left out, so this writes RowCount - 1 teams starting at sheet
            ' row 6.
            For ligne = 0 To resultats.DataGridViewResultats.RowCount - 2
                With ws
                    .Cells("B" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(0, ligne).Value
                    .Cells("C" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(1, ligne).Value
                    .Cells("D" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(2, ligne).Value
                End With        'ws
            Next ligne
            ' les quadrillages
            For ligne = 5 To resultats.DataGridViewResultats.RowCount + 4 Step 5
                For col = 1 To 3
                    ws.Cells(ligne, col).Style.Borders.SetBorders(MultipleBorders.Top Or MultipleBorders.Bottom, Color.Black, LineStyle.Thin)
                    ws.Rows(ligne).Style.Font.Weight = 700
                Next
            Next
            ' on met un format general
            ws.Rows(4).Style.Font.Weight = 700       ' fonte en gras pour tout
            ' on remonte toute la page
            For ligne = 4 To resultats.DataGridViewResultats.RowCount() + 4
                With ws
                    .Rows(ligne).Style.VerticalAlignment = VerticalAlignmentStyle.Center
                    .Rows(ligne).Style.HorizontalAlignment = HorizontalAlignmentStyle.Center
                    .Rows(ligne).Height = 25 * 18
                    .Rows(ligne).Style.Font.Name = "arial"
                End With        'ws
            Next ligne
            ' on ajuste
            For ligne = 1 To 3
                ws.Columns(ligne).AutoFit()
            Next ligne
            ws.Columns(0).Width = 1792
            ' Teams occupy indexes 5 to RowCount + 3, so the signature goes on the row just below
            ' them.
            SignatureXLS(ws, resultats.DataGridViewResultats.RowCount + 4, 0)
        Catch exc As Exception
            enregistrevenement(trans("PbCreaFicResEq") + " " + exc.Message)
            Throw
        End Try

    End Sub

    Private Sub XLSClassementManche(ByVal ws As ExcelWorksheet)
        Dim col, ligne As Integer
        Try
            EnteteFeuilleXLS(ws)
            ' Writes the round label on the title row, next to the event title in "A4".
            ws.Cells("E" + CStr(4)).Value = trans("Manche") + " " + CStr(QuelleMancheAffichee())
            With ws
                .Cells("A" + CStr(5)).Value = trans("Place")
                .Cells("B" + CStr(5)).Value = trans("Num")
                .Cells("C" + CStr(5)).Value = trans("Prenom")
                .Cells("D" + CStr(5)).Value = trans("Nom")
                .Cells("E" + CStr(5)).Value = trans("Points")
                .Cells("F" + CStr(5)).Value = trans("Tours")
                .Cells("G" + CStr(5)).Value = trans("Classe")
                .Cells("H" + CStr(5)).Value = trans("Categorie")
                .Cells("I" + CStr(5)).Value = trans("Club")
            End With    'ws
            For ligne = 0 To nombreAClasser - 1
                With ws
                    .Cells("A" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(0, ligne).Value
                    .Cells("B" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(1, ligne).Value 'num brassard
                    .Cells("C" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(2, ligne).Value
                    .Cells("D" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(3, ligne).Value
                    .Cells("E" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(4, ligne).Value
                    .Cells("F" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(5, ligne).Value
                    .Cells("G" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(6, ligne).Value
                    .Cells("H" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(7, ligne).Value
                    .Cells("I" + CStr(ligne + 6)).Value = resultats.DataGridViewResultats(8, ligne).Value
                End With       ' ws
            Next ligne
            ' les quadrillages
            For col = 0 To 8
                For ligne = 4 To nombreAClasser + 4
                    ws.Cells(ligne, col).Style.Borders.SetBorders(MultipleBorders.Top Or MultipleBorders.Bottom, Color.Black, LineStyle.Thin)
                Next ligne
            Next col

            ' on met un format general
            ws.Rows(4).Style.Font.Weight = 700       ' fonte en gras pour tout
            ' on remonte toute la page
            For ligne = 4 To nombreAClasser + 4
                With ws
                    .Rows(ligne).Style.VerticalAlignment = VerticalAlignmentStyle.Center
                    .Rows(ligne).Style.HorizontalAlignment = HorizontalAlignmentStyle.Center
                    .Rows(ligne).Height = 25 * 18
                    .Rows(ligne).Style.Font.Name = "arial"
                End With    ' ws
            Next ligne
            ' on ajuste
            For col = 0 To 9
                ws.Columns(col).AutoFit()
            Next col
            ws.Columns(0).Width = 1792
            SignatureXLS(ws, nombreAClasser + 5, 0)
        Catch exc As Exception
            enregistrevenement(trans("PbCreaFicResMan") + " " + exc.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills rows 1 to 4 with club, place and date, event name and title. These four rows are left
    ''' aligned, bold and 10 pt, unlike the centred table below.
    ''' </summary>
    Private Sub EnteteFeuilleXLS(ByVal ws As ExcelWorksheet)
        Dim l As Integer
        With ws
            .Cells("A" + CStr(1)).Value = laCompet.club
            ' The date is built from an, mois and jour in year/month/day order.
            .Cells("A" + CStr(2)).Value = laCompet.ville + "   " + an + "/" + mois + "/" + jour
            .Cells("A" + CStr(3)).Value = laCompet.nom
            .Cells("A" + CStr(4)).Value = laCompet.titre
        End With    'ws
        ' on met un format general
        ws.Rows(4).Style.Font.Weight = 700       ' fonte en gras pour tout
        For l = 0 To 3
            With ws
                .Rows(l).Style.VerticalAlignment = VerticalAlignmentStyle.Center
                .Rows(l).Style.HorizontalAlignment = HorizontalAlignmentStyle.Left
                .Rows(l).Height = 25 * 16
                .Rows(l).Style.Font.Name = "arial"
                .Rows(l).Style.Font.Size = 200
                .Rows(l).Style.Font.Weight = 700
            End With    ' ws
        Next l
    End Sub

    Private Sub SignatureXLS(ByVal ws As ExcelWorksheet, ByVal ligne As Integer, ByVal colonne As Integer)
        With ws.Cells(ligne, colonne)
            ' The date is written as day/month/two-digit year, and the time on a 24-hour clock.
            .Value = Now().ToString("dd/MM/yy") + " - " + Now().ToString("HH:mm") + " - WINDPOINTAGE multilingue Jean DUPONT - 2018 - Rev. Paul DURAND - FEDERATION"
            .Style.HorizontalAlignment = HorizontalAlignmentStyle.General
            .Style.Font.Name = "Arial"
            .Style.Font.Size = 160
            .Style.Font.Weight = 400
        End With    ' ws
    End Sub

    Function QuelClassement() As String
        If resultats.RadioButtonGeneral.Checked Then
            If resultats.RadioButtonIndiv.Checked Then
                QuelClassement = "GeneralIndividuel"
            Else
                QuelClassement = "GeneralEquipes"
            End If
        Else
            QuelClassement = "Manche"
        End If
    End Function

    ''' <summary>
    ''' Returns the first round whose radio button is checked, counting from 1. It returns -1 when
    ''' none is checked, and -1 then shows up in the file name and the round label.
    ''' </summary>
    Function QuelleMancheAffichee() As Integer
        Dim i As Integer
        Dim lesBoutonRadio(20) As RadioButton
        ' on cherche à quelle manche on se trouve
        For i = 1 To nombreManches
            If resultats.RadioButtonManche(i).Checked Then
                Return i
            End If
        Next i
        Return -1 ' il y a un pb
    End Function

    Sub TryToDisplayGeneratedFile(ByVal fileName As String)
        'this sub will try to show the generated file using the default application
        ' it checked first if the user want to see the file with default application.
        ' it not try to open explorers with the windpointage-data directory
        Try
            ' If the associated application cannot be started, the folder is shown instead. A
            ' failure of that fallback is not caught here and reaches the caller's handler after
            ' the file is already saved.
            ' The folder is given with the system's separator: Mono reads a backslash in the arguments as an escape.
            If My.Settings.LanceAutoApp Then
                Process.Start(fileName)
            Else
                Process.Start("explorer.exe", IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "WP-data"))
            End If
        Catch ex As Exception
            Process.Start("explorer.exe", IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "WP-data"))
            enregistrevenement(trans("EchecOuvLogAssFic") + " " + fileName + trans(":") + " " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as XLSResultats, but with SaveFileDialog3 and an underscore before the round
    ''' number. Errors show the exception text and are also passed to listedeserreurs.
    ''' </summary>
    Sub ODSResultats()
        Dim workBooks As ExcelFile
        Dim nomClassement As String
        Dim nomSortieOds As String
        Dim workSheets As ExcelWorksheetCollection
        Dim monDialog As DialogResult

        Try
            workBooks = New ExcelFile
            ' Create a new Worksheet
            workSheets = workBooks.Worksheets

            nomClassement = Nothing
            Select Case QuelClassement()
                Case "GeneralIndividuel"
                    nomClassement = NomFichierSeul + "_" + trans("Indiv")
                Case "GeneralEquipes"
                    nomClassement = NomFichierSeul + "_" + trans("Equip")
                Case "Manche"
                    nomClassement = NomFichierSeul + "_" + trans("Manche") + "_" + CStr(QuelleMancheAffichee())
            End Select
            ' le seul moyen de choisir le titre du fichier est 'par sauvegarde
            ' il est sauvé d'office dans la racine M D R comme est passé le repertoire initial en propriété du sauvedialog
            resultats.SaveFileDialog3.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
            resultats.SaveFileDialog3.FileName = nomClassement
            monDialog = resultats.SaveFileDialog3.ShowDialog()
            If monDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            Else
                nomSortieOds = resultats.SaveFileDialog3.FileName    ' choisi par l'arbitre
                Select Case QuelClassement()
                    Case "GeneralIndividuel"
                        XLSClassementIndividuel(workSheets.Add(trans("ResultWP")))
                    Case "GeneralEquipes"
                        XLSClassementEquipes(workSheets.Add(trans("ResultWP")))
                    Case "Manche"
                        XLSClassementManche(workSheets.Add(trans("ResultWP")))
                End Select
                workSheets.ActiveWorksheet = workSheets(trans("ResultWP"))
                ' SaveOds writes the ODS format whatever extension the chosen name has.
                workBooks.SaveOds(nomSortieOds)
                MsgBox(trans("ExportTerm") + vbLf + trans("Fichier:") + " " + nomSortieOds, MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
                LogMessages(Now() + " " + trans("ExportResultFic") + " " + nomSortieOds)
                ' et on affiche le fichier dans excel ou dans openoffice
                TryToDisplayGeneratedFile(nomSortieOds)
            End If
        Catch exc As Exception
            MsgBox(trans("PbExport") + " " + exc.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            listedeserreurs(exc.Message, " " + trans("CreerFicOds"))
        End Try
    End Sub

End Module
