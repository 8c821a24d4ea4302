' Exports the results grid as a delimited text file: a tab-separated TXT or a semicolon-separated
' CSV. ResultatsTXT asks QuelClassement which ranking is on screen and suggests a file name. It
' shows the save dialog and takes the separator from the chosen filter. It then hands the
' separator and path to one of three writers. Each writer writes a translated header line, then
' one line per row of Resultats.DataGridViewResultats, closes the file, reports and logs the
' export, and opens the result. Option Compare Text makes the string tests on the ranking name
' case-insensitive.
Option Compare Text

Module resultatsTXT

    Public Sub ResultatsTXT()
        Dim separateur As Integer

        Dim fichiersuggere As String = Nothing
        ' The ranking name picks the suffix of the suggested file name. For example, with
        ' NomFichierSeul "course" and round 3 shown, the suggestion is "course_" plus the
        ' translated "Manche" plus " 3". An unmatched name leaves the suggestion unset.
        Dim idx As String = QuelClassement()

        If idx = "GeneralIndividuel" Then
            fichiersuggere = NomFichierSeul + "_" + trans("Indiv")
        ElseIf idx = "GeneralEquipes" Then
            fichiersuggere = NomFichierSeul + "_" + trans("Equip")
        ElseIf idx = "Manche" Then
            fichiersuggere = NomFichierSeul + "_" + trans("Manche") + " " + CStr(QuelleMancheAffichee())
        End If

        Dim fichierResXLS As String
        ' The dialog opens in the WP-data folder under the user's Documents folder.
        Inscriptions.SaveFileDialog3.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\").ToString()
        Inscriptions.SaveFileDialog3.FileName = fichiersuggere
        Dim reponse As DialogResult = Inscriptions.SaveFileDialog3.ShowDialog()
        ' Cancelling returns before any file is opened, so nothing on disk changes.
        If reponse = DialogResult.Cancel Then
            Exit Sub
        End If
        ' Filter 1 gives Chr(9), a tab, and filter 2 gives Chr(59), a semicolon. The integer is
        ' passed on and turned into a character with Chr wherever a field boundary is written.
        Select Case Inscriptions.SaveFileDialog3.FilterIndex
            Case 1
                Inscriptions.SaveFileDialog3.DefaultExt = "TXT"
                separateur = 9
            Case 2
                Inscriptions.SaveFileDialog3.DefaultExt = "CSV"
                separateur = 59
        End Select

        ' FileName holds the full path the user confirmed, and each writer uses it as given.
        fichierResXLS = Inscriptions.SaveFileDialog3.FileName

        ' The ranking is queried again here and dispatched with the same three names as above. If
        ' it matches none of them, the dialog is shown but no writer runs.
        Dim idx1 As String = QuelClassement()
        If idx1 = "GeneralIndividuel" Then
            TXTclassementIndividuel(separateur, fichierResXLS)
        ElseIf idx1 = "GeneralEquipes" Then
            TXTclassementEquipe(separateur, fichierResXLS)
        ElseIf idx1 = "Manche" Then
            TXTclassementManche(separateur, fichierResXLS)
        End If

    End Sub

    ''' <summary>
    ''' Writes the individual ranking. It has two layouts chosen by RadioButtonGeneral. The general
    ''' layout has one column per round followed by total, penalties, class, category and club. The
    ''' other layout is nine fixed columns copied straight from the grid.
    ''' </summary>
    Private Sub TXTclassementIndividuel(ByVal separateur As Integer, ByVal fichierchoisi As String)

        Dim sw1 As IO.StreamWriter = Nothing
        Try
            ' Passing False to StreamWriter overwrites any existing file instead of appending.
            ' Text is written in the platform's default encoding.
            sw1 = New IO.StreamWriter(fichierchoisi, False, System.Text.Encoding.Default)
            ' Indexes 1 to nombreManches are used; index 0 stays empty.
            Dim Namanches(20) As String
            Dim champmanches As String = Nothing

            Dim champPlaceLabel As String
            Dim champNomLabel As String
            Dim champPrenomLabel As String
            Dim champNumLabel As String
            Dim champTotalLabel As String
            Dim champPointsLabel As String
            Dim champToursLabel As String
            Dim champPenalitesLabel As String
            Dim champClasseLabel As String
            Dim champCategorieLabel As String
            Dim champClubLabel As String
            Dim champLigneTXT As String
            Dim iman As Integer
            Dim nligne As Integer

            champPlaceLabel = trans("Place")
            champNumLabel = trans("Num")
            champPrenomLabel = trans("Prenom")
            champNomLabel = trans("Nom")

            ' champmanches starts unset, so each round adds a separator before its label. It can
            ' therefore follow the Prenom label directly. With two rounds and tabs it becomes tab
            ' "Manche 1" tab "Manche 2". With zero rounds it stays empty and Prenom is followed by
            ' the separator before Total.
            For iman = 1 To nombreManches
                Namanches(iman) = trans("Manche") + " " + iman.ToString
                champmanches = champmanches + Chr(separateur) + Namanches(iman)
            Next
            champTotalLabel = trans("Total")
            champPenalitesLabel = trans("Penalites")
            champClasseLabel = trans("Classe")
            champCategorieLabel = trans("Categorie")
            champClubLabel = trans("Club")
            champPointsLabel = trans("Points")
            champToursLabel = trans("Tours")

            If Resultats.RadioButtonGeneral.Checked Then
                champLigneTXT = champPlaceLabel + Chr(separateur) + champNumLabel + Chr(separateur) _
         + champNomLabel + Chr(separateur) _
         + champPrenomLabel _
         + champmanches + Chr(separateur) + champTotalLabel + Chr(separateur) _
         + champPenalitesLabel + Chr(separateur) + champClasseLabel + Chr(separateur) _
         + champCategorieLabel + Chr(separateur) + champClubLabel

                sw1.WriteLine(champLigneTXT)

                For nligne = 0 To Resultats.DataGridViewResultats.RowCount - 1
                    ' Grid cell values are assigned straight to strings. Column 3 lands in the
                    ' name field and column 2 in the first-name field, and the name is written
                    ' first, matching the header order Nom then Prenom.
                    champPlaceLabel = Resultats.DataGridViewResultats.Item(0, nligne).Value
                    champNumLabel = Resultats.DataGridViewResultats.Item(1, nligne).Value
                    champPrenomLabel = Resultats.DataGridViewResultats.Item(2, nligne).Value
                    champNomLabel = Resultats.DataGridViewResultats.Item(3, nligne).Value
                    ' The round fields are reset for each row so values from the previous row do
                    ' not pile up.
                    champmanches = Nothing
                    For iman = 1 To nombreManches
                        ' Round columns sit between the four fixed columns and the totals. Round m
                        ' is column 3 + m; total, penalties and club stay in columns 24, 25 and 26.
                        Namanches(iman) = Resultats.DataGridViewResultats.Item(3 + iman, nligne).Value
                        champmanches = champmanches + Chr(separateur) + Namanches(iman)
                    Next
                    champTotalLabel = Resultats.DataGridViewResultats.Item(24, nligne).Value
                    champPenalitesLabel = Resultats.DataGridViewResultats.Item(25, nligne).Value
                    ' Class and category are not read from the grid. They are looked up in
                    ' inscrits through the entrant index in compilManches(nligne, 0). Grid row n
                    ' must therefore correspond to compilManches row n, or the wrong entrant's
                    ' class is written.
                    champClasseLabel = inscrits(C_CLASSE, compilManches(nligne, 0))
                    champCategorieLabel = inscrits(C_CATEG, compilManches(nligne, 0))
                    champClubLabel = Resultats.DataGridViewResultats.Item(26, nligne).Value
                    champLigneTXT = champPlaceLabel + Chr(separateur) + champNumLabel + Chr(separateur) _
                     + champNomLabel + Chr(separateur) _
                     + champPrenomLabel _
                     + champmanches + Chr(separateur) + champTotalLabel + Chr(separateur) _
                     + champPenalitesLabel + Chr(separateur) + champClasseLabel + Chr(separateur) _
                     + champCategorieLabel + Chr(separateur) + champClubLabel
                    sw1.WriteLine(champLigneTXT)
                    ' DoEvents lets the window repaint and handle input between rows during a long
                    ' export.
                    Application.DoEvents()
                Next
            Else
                ' In the non-general layout the header uses the Points and Tours labels instead of
                ' the per-round and total columns.
                champLigneTXT = champPlaceLabel + Chr(separateur) + champNumLabel + Chr(separateur) _
                + champNomLabel + Chr(separateur) _
                + champPrenomLabel + Chr(separateur) + champPointsLabel + Chr(separateur) + champToursLabel + Chr(separateur) _
                + champClasseLabel + Chr(separateur) + champCategorieLabel + Chr(separateur) + champClubLabel

                sw1.WriteLine(champLigneTXT)

                ' Columns 0 to 8 are copied in order, so this branch assumes the grid shows these
                ' nine columns.
                For nligne = 0 To Resultats.DataGridViewResultats.RowCount - 1
                    champPlaceLabel = Resultats.DataGridViewResultats.Item(0, nligne).Value
                    champNumLabel = Resultats.DataGridViewResultats.Item(1, nligne).Value
                    champPrenomLabel = Resultats.DataGridViewResultats.Item(2, nligne).Value
                    champNomLabel = Resultats.DataGridViewResultats.Item(3, nligne).Value
                    champPointsLabel = Resultats.DataGridViewResultats.Item(4, nligne).Value
                    champToursLabel = Resultats.DataGridViewResultats.Item(5, nligne).Value
                    champClasseLabel = Resultats.DataGridViewResultats.Item(6, nligne).Value
                    champCategorieLabel = Resultats.DataGridViewResultats.Item(7, nligne).Value
                    champClubLabel = Resultats.DataGridViewResultats.Item(8, nligne).Value
                    champLigneTXT = champPlaceLabel + Chr(separateur) + champNumLabel + Chr(separateur) _
                    + champNomLabel + Chr(separateur) _
                    + champPrenomLabel + Chr(separateur) + champPointsLabel + Chr(separateur) + champToursLabel + Chr(separateur) _
                    + champClasseLabel + Chr(separateur) + champCategorieLabel + Chr(separateur) + champClubLabel
                    sw1.WriteLine(champLigneTXT)
                    Application.DoEvents()
                Next
            End If
            ' The writer is closed before the message and the file display, so all lines are
            ' flushed to disk first.
            sw1.Close()
            MsgBox(trans("ExportTerm") + vbLf + trans("Fichier:") + " " + fichierchoisi, MsgBoxStyle.Information)
            LogMessages(Now() + " " + trans("ExportResultIndFic") + " " + fichierchoisi)

            ' The generated file is opened only after the success message and the log entry.
            TryToDisplayGeneratedFile(fichierchoisi)

        Catch ex As Exception

            ' Any failure while creating, writing or closing the file ends here. The error is
            ' shown and recorded through listedeserreurs, and the writer is closed if it was
            ' created. Lines already written remain in the file.
            MsgBox(trans("PbExport") + " " + ex.Message, MsgBoxStyle.Critical)
            listedeserreurs(ex.Message, " " + trans("ResultIndiv") + " txt")
            If sw1 IsNot Nothing Then sw1.Close()

        End Try

    End Sub


    ''' <summary>
    ''' Writes the team ranking as three columns: place, club and points, taken from grid columns 0
    ''' to 2.
    ''' </summary>
    Private Sub TXTclassementEquipe(ByVal separateur As Integer, ByVal fichierchoisi As String)

        Dim sw1 As IO.StreamWriter = Nothing
        Try
            sw1 = New IO.StreamWriter(fichierchoisi, False, System.Text.Encoding.Default)
            Dim champLigneTXT As String
            Dim champPlaceLabel As String
            Dim champClubLabel As String
            Dim champPointsLabel As String
            Dim nligne As Integer


            champPlaceLabel = trans("Place")
            champClubLabel = trans("Club")
            champPointsLabel = trans("Points")
            ' The header is built from the same three variables that later hold each row's values,
            ' so header and rows share one field order.
            champLigneTXT = champPlaceLabel + Chr(separateur) + champClubLabel + Chr(separateur) + champPointsLabel
            sw1.WriteLine(champLigneTXT)

            For nligne = 0 To Resultats.DataGridViewResultats.RowCount - 1
                champPlaceLabel = Resultats.DataGridViewResultats.Item(0, nligne).Value
                champClubLabel = Resultats.DataGridViewResultats.Item(1, nligne).Value
                champPointsLabel = Resultats.DataGridViewResultats.Item(2, nligne).Value
                champLigneTXT = champPlaceLabel + Chr(separateur) + champClubLabel + Chr(separateur) + champPointsLabel
                sw1.WriteLine(champLigneTXT)
                Application.DoEvents()
            Next

            sw1.Close()
            MsgBox(trans("ExportTerm") + vbLf + trans("Fichier:") + " " + fichierchoisi, MsgBoxStyle.Information)
            LogMessages(Now() + " " + trans("ExportResultEqFic") + " " + fichierchoisi)

            TryToDisplayGeneratedFile(fichierchoisi)

        Catch ex As Exception

            MsgBox(trans("PbExport") + " " + ex.Message, MsgBoxStyle.Critical)
            listedeserreurs(ex.Message, " " + trans("ResultEq") + " txt")
            If sw1 IsNot Nothing Then sw1.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Writes one round's ranking with the same nine-column layout as the non-general individual
    ''' export. It copies grid columns 0 to 8 without any lookup in inscrits.
    ''' </summary>
    Private Sub TXTclassementManche(ByVal separateur As Integer, ByVal fichierchoisi As String)

        Dim sw1 As IO.StreamWriter = Nothing
        Try
            sw1 = New IO.StreamWriter(fichierchoisi, False, System.Text.Encoding.Default)
            Dim champLigneTXT As String

            Dim champPlaceLabel As String
            Dim champNum As String
            Dim champNomLabel As String
            Dim champPrenomLabel As String
            Dim champClasseLabel As String
            Dim champCategorieLabel As String
            Dim champClubLabel As String
            Dim champPointsLabel As String
            Dim champToursLabel As String
            Dim nligne As Integer

            champPlaceLabel = trans("Place")
            champNum = trans("Num")
            champPrenomLabel = trans("Prenom")
            champNomLabel = trans("Nom")
            champClasseLabel = trans("Classe")
            champCategorieLabel = trans("Categorie")
            champClubLabel = trans("Club")
            champPointsLabel = trans("Points")
            champToursLabel = trans("Tours")

            ' The header field order matches the row lines built below. Column 3 goes under Nom
            ' and column 2 under Prenom.
            champLigneTXT = champPlaceLabel + Chr(separateur) + champNum + Chr(separateur) _
     + champNomLabel + Chr(separateur) _
     + champPrenomLabel + Chr(separateur) + champPointsLabel + Chr(separateur) + champToursLabel + Chr(separateur) _
     + champClasseLabel + Chr(separateur) + champCategorieLabel + Chr(separateur) + champClubLabel

            sw1.WriteLine(champLigneTXT)

            For nligne = 0 To Resultats.DataGridViewResultats.RowCount - 1
                champPlaceLabel = Resultats.DataGridViewResultats.Item(0, nligne).Value
                champNum = Resultats.DataGridViewResultats.Item(1, nligne).Value
                champPrenomLabel = Resultats.DataGridViewResultats.Item(2, nligne).Value
                champNomLabel = Resultats.DataGridViewResultats.Item(3, nligne).Value
                champPointsLabel = Resultats.DataGridViewResultats.Item(4, nligne).Value
                champToursLabel = Resultats.DataGridViewResultats.Item(5, nligne).Value
                champClasseLabel = Resultats.DataGridViewResultats.Item(6, nligne).Value
                champCategorieLabel = Resultats.DataGridViewResultats.Item(7, nligne).Value
                champClubLabel = Resultats.DataGridViewResultats.Item(8, nligne).Value
                champLigneTXT = champPlaceLabel + Chr(separateur) + champNum + Chr(separateur) _
         + champNomLabel + Chr(separateur) _
         + champPrenomLabel + Chr(separateur) + champPointsLabel + Chr(separateur) + champToursLabel + Chr(separateur) _
         + champClasseLabel + Chr(separateur) + champCategorieLabel + Chr(separateur) + champClubLabel
                sw1.WriteLine(champLigneTXT)
                Application.DoEvents()
            Next

            sw1.Close()
            MsgBox(trans("ExportTerm") + vbLf + trans("Fichier:") + " " + fichierchoisi, MsgBoxStyle.Information)

            ' The log shows nManche + 1 as the round number, so nManche counts from zero. The
            ' class name comes from listeClasses at index nGroupe.
            LogMessages(Now() + " " + trans("ExportResultManN") + " " + (nManche + 1).ToString + " " + trans("classe") + " " + listeClasses(nGroupe) + " " + trans("surFichier") + " " + fichierchoisi)

            TryToDisplayGeneratedFile(fichierchoisi)

        Catch ex As Exception

            MsgBox(trans("PbExport") + " " + ex.Message, MsgBoxStyle.Critical)
            listedeserreurs(ex.Message, " " + trans("ResultMan") + " / txt")
            ' As in the other writers, the file is closed only when the StreamWriter was actually
            ' created before the failure.
            If sw1 IsNot Nothing Then sw1.Close()

        End Try

    End Sub


End Module
