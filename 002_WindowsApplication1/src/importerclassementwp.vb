' Loads a ranking spreadsheet chosen by the user into the Inscriptions form: the competition
' header cells, one entry per competitor, and the finishing order of each race. The first
' worksheet is read with GemBox.Spreadsheet. Row 5 holds column titles and competitors start at
' row 6. The club column found in row 5 fixes where the class, category and departure columns lie
' to its left, and how many race columns there are. Competitor fields go into Inscriptions.import,
' departure places into inscrits and finishing orders into pointageManche; the form's grid and
' list boxes are then rebuilt. Any exception ends the import with a message and a logged event.
Option Compare Text
Option Strict On
Imports System
Imports GemBox.Spreadsheet

Module importerclassementwp
    Public Sub importerwp()
        Try
            Inscriptions.OpenFileDialog1.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
            Dim OpenFile As String = CStr(Inscriptions.OpenFileDialog1.ShowDialog())
            ' ShowDialog returns a DialogResult, and after CStr and CInt the value 2 is
            ' DialogResult.Cancel, so cancelling the dialog ends the import.
            If CInt(OpenFile) = 2 Then Exit Sub
            Dim i As Integer
            Dim ligneexcel As String
            Dim cellule As String
            Dim cell1 As String
            Dim cellrang As String
            Dim RecordCount As Integer
            Dim colint As Integer
            Dim maximus As Integer
            Dim colletr As New ExcelFile
            Dim lacoll As ExcelWorksheetCollection = colletr.Worksheets
            Dim wSheet As ExcelFile
            Dim cell As String
            Dim targetSheet As ExcelWorksheet
            Dim FileName As String
            Dim colletrversnum() As String
            Dim col2 As String
            Dim col3 As String
            Dim col4 As String
            Dim col5 As String
            Dim col6 As String
            Dim col7 As String
            Dim colinit As Integer
            wSheet = colletr

            wSheet.LoadXls(Inscriptions.OpenFileDialog1.FileName)
            targetSheet = wSheet.Worksheets(0)

            ' Zero-based index of the last used row; it only sizes import and bounds the search
            ' below.
            RecordCount = targetSheet.GetUsedCellRange.LastRowIndex
            colint = targetSheet.GetUsedCellRange.LastColumnIndex + 1
            Inscriptions.import = New String(8, RecordCount) {}


            colletrversnum = New String(31) {}

            Application.DoEvents()
            FileName = Inscriptions.OpenFileDialog1.FileName
            Inscriptions.Label2.Visible = True
            Inscriptions.Label3.Visible = True
            Inscriptions.Label2.TextAlign = ContentAlignment.MiddleCenter
            Inscriptions.Label3.TextAlign = ContentAlignment.MiddleCenter
            Inscriptions.Label2.Text = trans("ImportDepuisFeuil")
            Inscriptions.Label3.Text = FileName
            ' Sheet row numbers start at 1, so adding 4 to the zero-based last index lets the
            ' search reach past the last used row and always meet an empty B cell.
            RecordCount = RecordCount + 4

            Dim corr1b, corr2b As Integer

            ' Finds the first empty cell in column B from row 6, and RecordCount becomes the last
            ' filled row. With rows 6 to 15 filled it is 15, giving ten entries numbered 1 to 10
            ' (row minus 5).
            For corr1b = 6 To RecordCount
                If CStr(targetSheet.Cells.Item("B" & CStr(corr1b)).Value) = vbNullString Then
                    RecordCount = corr1b - 1
                    Exit For
                End If
            Next


            ' Maps column numbers to letters: 1 to 26 give A to Z, and 27 to 29 give AA to AC.
            maximus = 26 '26 pour a-z
            For corr2b = 1 To maximus
                colletrversnum(corr2b) = Chr(64 + corr2b).ToString
            Next corr2b
            For corr2b = 27 To 29
                colletrversnum(corr2b) = "A" & Chr(64 + corr2b - 26).ToString
            Next corr2b
            ' Searches row 5 for the translated club title. When it is found, colint becomes that
            ' column number; otherwise colint keeps the count of used columns.
            For corr2b = 1 To colint
                If CStr(targetSheet.Cells.Item(colletrversnum(corr2b) & "5").Value) = trans("Club") Then '"Club"
                    colint = corr2b
                    Exit For
                End If
            Next

            ' col2 is the club column itself, col5 is one column to its left, col6 two and col7
            ' three. With the club in column 12 (L), col7 is Chr(73) = I. From 30 onward a letter
            ' follows A, so colint 30 gives AA for col7.
            If colint < 30 Then
                col7 = Chr(colint + 61).ToString
            Else
                col7 = "A" & Chr(colint + 35).ToString
            End If

            If colint < 29 Then
                col6 = Chr(colint + 62).ToString
            Else
                col6 = "A" & Chr(colint + 36).ToString
            End If

            If colint < 28 Then
                col5 = Chr(colint + 63).ToString
            Else
                col5 = "A" & Chr(colint + 37).ToString
            End If

            If colint < 27 Then
                col2 = Chr(colint + 64).ToString
            Else
                col2 = "A" & Chr(colint + 38).ToString
            End If

            ' Item(row, column) is zero-based, so these read cells A1 to A4.
            laCompet.ville = CStr(targetSheet.Cells.Item(1, 0).Value)
            laCompet.nom = CStr(targetSheet.Cells.Item(2, 0).Value)
            laCompet.titre = CStr(targetSheet.Cells.Item(3, 0).Value)
            laCompet.club = CStr(targetSheet.Cells.Item(0, 0).Value)

            For colinit = 6 To RecordCount
                Inscriptions.Refresh()
                cell1 = "B" & CStr(colinit)
                col3 = "C" & CStr(colinit)
                col4 = "D" & CStr(colinit)

                ligneexcel = col6 & CStr(colinit)
                cellrang = col5 & CStr(colinit)
                cellule = col2 & CStr(colinit)

                With Inscriptions
                    ' Entry n comes from sheet row n + 5. Index 0 holds n, 1 column D in capitals,
                    ' 2 column C with only its first letter capitalised, 3 and 4 the columns two
                    ' and one left of the club, 5 column B in capitals, and 6 the club.
                    .import(0, colinit - 5) = CStr(colinit - 5)
                    .import(1, colinit - 5) = UCase(CStr((targetSheet.Cells.Item(col4).Value))) 'nom
                    .import(2, colinit - 5) = UCase(Left(CStr(targetSheet.Cells.Item(col3).Value), 1)) & LCase(Mid(CStr(targetSheet.Cells.Item(col3).Value), 2))
                    .import(3, colinit - 5) = CStr(targetSheet.Cells.Item(ligneexcel).Value)
                    .import(4, colinit - 5) = CStr(targetSheet.Cells.Item(cellrang).Value)
                    .import(5, colinit - 5) = UCase(CStr(targetSheet.Cells.Item(cell1).Value))
                    .import(6, colinit - 5) = CStr(targetSheet.Cells.Item(cellule).Value)
                End With

            Next colinit


            ' Line feeds inside cells become non-breaking spaces and any at either end are
            ' trimmed, so a multi-line cell ends up on one line.
            For corr2b = 1 To 7
                For i = 0 To RecordCount - 1
                    If Inscriptions.import(corr2b, i) IsNot Nothing Then
                        Inscriptions.import(corr2b, i) = Inscriptions.import(corr2b, i).Replace(Chr(10), Chr(160))
                        Inscriptions.import(corr2b, i) = Inscriptions.import(corr2b, i).Trim(Chr(160))
                    End If

                Next i

            Next corr2b
            ' Non-empty departure cells, three columns left of the club, go into column 7 of
            ' inscrits under the same entry numbers.
            For colinit = 6 To RecordCount
                cell = col7 & CStr(colinit)
                If CStr(targetSheet.Cells.Item(cell).Value) <> vbNullString Then
                    inscrits(7, colinit - 5) = CStr(targetSheet.Cells.Item(cell).Value)
                End If
            Next colinit


            Inscriptions.DataGridView1.Visible = True
            Inscriptions.dedoublonner()


            Inscriptions.Label2.Visible = True
            Inscriptions.Label2.Text = trans("RegroupClaImport")
            regrouperlaclasse()


            Inscriptions.Label2.Text = trans("ImportDesMan")
            Dim corr3b, nbpointage As Integer
            ' Race columns start at E (column 5) and number colint - 9, so with the club in column
            ' 12 there are 3 races, in columns E to G.
            nbpointage = colint - 9

            ' TableauConvert2(entry, race) holds the placing text of that entry in that race, both
            ' counted from 1.
            Dim TableauConvert2(RecordCount, nbpointage + 1) As String
            For corr3b = 0 To nbpointage - 1
                For corr2b = 6 To RecordCount
                    ligneexcel = colletrversnum(corr3b + 5) & CStr(corr2b)
                    TableauConvert2(corr2b - 5, corr3b + 1) = CStr(targetSheet.Cells.Item(ligneexcel).Value)
                Next corr2b
            Next corr3b
            Dim manche As Integer
            Dim maxmanche As Integer
            For manche = 1 To nbpointage


                Inscriptions.Label2.Text = trans("TransfResMan") & " " & manche & " " & trans("enFeuillPtge")

                For corr2b = 1 To RecordCount - 5
                    ' A placing that is not numeric makes CInt throw, which stops the whole import
                    ' through the Catch below. The winner scores 0 under the Mini 4 rules and 1 under
                    ' the Blokart rule.
                    If CInt(TableauConvert2(corr2b, manche)) <= 1 Then
                        ' pointageManche(place - 1, race - 1, 0) receives the entry number; only
                        ' the first entry with a placing of 1 or less counts as the winner.
                        pointageManche(0, manche - 1, 0) = CStr(corr2b)
                        Exit For
                    End If
                Next

                ' Places 2 up to the number of entries are filled in turn: if entry 4 placed 2nd
                ' in race 1, pointageManche(1, 0, 0) becomes "4". A place that no entry holds
                ' leaves its slot unchanged.
                For maxmanche = 2 To RecordCount - 5
                    For corr2b = 1 To RecordCount - 5
                        If CInt(TableauConvert2(corr2b, manche)) = maxmanche Then
                            pointageManche(maxmanche - 1, manche - 1, 0) = CStr(corr2b)
                            Exit For
                        End If
                    Next corr2b
                Next maxmanche

            Next manche
            'it's important set array2 reference to Nothing or call GC.Collect() explicity here
            TableauConvert2 = Nothing

            ' Runs only after import, inscrits and pointageManche are all filled.
            Inscriptions.regenereDatagridView1()

            Inscriptions.remplirListBox1()
            Inscriptions.remplirListBox2()

            Application.DoEvents()

        Catch ex As Exception
            ' The message includes the exception text, and the same text is written to the event
            ' log.
            MsgBox(trans("ImportImpossVerifExcel") & vbCr & trans("LeFormatClasstImport") & vbCr & vbCr & ex.Message)
            enregistrererreurs.enregistrevenement(trans("PbImport") & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Calls recenserLesClasses, then copies listClasses(0) through listClasses(nombreClasses - 1)
    ''' into row 0 of groupeClasses.
    ''' </summary>
    Private Sub regrouperlaclasse()
        Inscriptions.recenserLesClasses() 'Remplir la liste des classes 
        Dim i As Integer
        For i = 0 To nombreClasses - 1
            groupeClasses(0, i) = listClasses(i)
        Next
    End Sub

End Module
