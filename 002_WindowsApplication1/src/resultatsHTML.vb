' Exports the results grid on the results form as a standalone HTML page. HTMLResultats picks a
' default file name from the ranking type, asks the user for a path, then passes it to one of
' three writers: individual, team or round ranking. Each writer builds the whole page in the
' module-level TempoHTML buffer. EnteteHTML resets the buffer and writes the head and competition
' banner, the writer adds the title, the header row and one row per grid row, and SignatureHTML
' closes the page before the buffer goes to disk in a single write. Option Compare Text makes the
' ranking-name matches in Select Case ignore letter case.
Option Compare Text
Imports System.IO


Module resultatsHTML

    ''' <summary>
    ''' Shared page buffer, valid only from an EnteteHTML call, which resets it, to the WriteLine
    ''' that saves it. Writers must call EnteteHTML first, or text from an earlier export would be
    ''' kept.
    ''' </summary>
    Dim TempoHTML As String

#Region "indiv-GEN-equipe-sauve.vb"
    ''' <summary>
    ''' Imprime les résultats au format Internet HTML
    ''' </summary>
    Public Sub HTMLResultats()
        Dim NomHTML As String
        Dim NomPropresHTML As String = Nothing
        Dim choixsv As DialogResult

        ' If QuelClassement returns none of the three names, NomPropresHTML stays Nothing, the
        ' dialog opens with no suggested name, and the second Select runs no writer.
        Select Case QuelClassement()
            Case "GeneralIndividuel"
                NomPropresHTML = NomFichierSeul & "_" & trans("Indiv")
            Case "GeneralEquipes"
                NomPropresHTML = NomFichierSeul & "_" & trans("Equip")
            Case "Manche"
                ' For a round, a space and the displayed round are added after the translated
                ' word, so the name reads file name, underscore, word, round.
                NomPropresHTML = NomFichierSeul & "_" & trans("Manche") & " " & QuelleMancheAffichee()
        End Select

        ' The dialog starts in a folder under the user's Documents, but any other folder can still
        ' be chosen.
        resultats.SaveFileDialog1.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\"
        resultats.SaveFileDialog1.FileName = NomPropresHTML

        choixsv = resultats.SaveFileDialog1.ShowDialog()

        ' Only Cancel is tested; any other dialog result is taken as a chosen path.
        If choixsv = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        Else
            NomHTML = resultats.SaveFileDialog1.FileName
        End If

        ' The ranking type is queried again rather than stored, so it must still match the value
        ' used for the suggested name.
        Select Case QuelClassement()
            Case "GeneralIndividuel"
                HTMLClassementGeneral(NomHTML)
            Case "GeneralEquipes"
                HTMLClassementEquip(NomHTML)
            Case "Manche"
                HTMLClassementManche(NomHTML)
        End Select

    End Sub


#Region "indiv-GEN-equipe-sauve.vb"
    ''' <summary>
    ''' Enregistre le classement individuel en format internet
    ''' </summary>
    Private Sub HTMLClassementGeneral(ByVal NomHTML As String)
        Dim Rang, Col, Col2, Ncol As Integer
        Dim m As Integer
        Dim FicName As StreamWriter = Nothing

        Try
            ' Append False overwrites an existing file, and the bytes use the system default
            ' encoding.
            FicName = New StreamWriter(NomHTML, False, System.Text.Encoding.Default)

            EnteteHTML()

            ' The title closes the paragraph that EnteteHTML's banner opened.
            TempoHTML = TempoHTML & laCompet.titre & "</P>"

            TempoHTML = TempoHTML & "<table style=""border-collapse: collapse; padding-left: 0; padding-right: 0"" bordercolor=""#111111"" cellpadding=""0"" cellspacing=""0""><tr bgcolor=red>"
            TempoHTML = TempoHTML & "<TD> " & trans("Pl") & ". </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Num") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Prenom") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Nom") & " </font></td>"
            ' One header cell per round. For example, nombreManches = 3 gives 4 + 3 + 5 = 12
            ' header cells, the value stored in Ncol.
            For m = 1 To nombreManches
                TempoHTML = TempoHTML & "<TD> " & trans("M") & CStr(m) & "</font></td>"
            Next
            TempoHTML = TempoHTML & "<TD> " & trans("Total") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Penal.") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Classe") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Categorie") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Club") & " </font></td></tr>"

            ' Runs before the row loop, whose class and category cells index compilManches by grid
            ' row.
            compterlesmanches()

            Ncol = 4 + 5 + nombreManches
            Col2 = resultats.DataGridViewResultats.Columns.Count
            For Rang = 0 To (resultats.DataGridViewResultats.RowCount - 1)
                TempoHTML = TempoHTML & "<tr>"
                For Col = 0 To 3
                    TempoHTML = TempoHTML & "<TD>" & CStr(resultats.DataGridViewResultats(Col, Rang).Value) & "</font></td>"
                Next
                ' Round m is read from grid column 3 + m, so rounds fill columns 4 to 3 +
                ' nombreManches. These stay clear of the fixed columns 24 to 26 only while
                ' nombreManches is at most 20.
                For m = 1 To nombreManches
                    ' A round cell drawn in red on screen is written in a blue font in the page,
                    ' so the mark stays visible.
                    If resultats.DataGridViewResultats(3 + m, Rang).Style.ForeColor = Color.Red Then
                        TempoHTML = TempoHTML & "<TD><font color=#0000FF>" & CStr(resultats.DataGridViewResultats(3 + m, Rang).Value) & "</font></td>"
                    Else
                        TempoHTML = TempoHTML & "<TD>" & CStr(resultats.DataGridViewResultats(3 + m, Rang).Value) & "</font></td>"
                    End If
                Next
                ' The total, in bold, comes from column 24; column 25 goes under the penalty
                ' header.
                TempoHTML = TempoHTML & "<TD><b>" & CStr(resultats.DataGridViewResultats(24, Rang).Value) & "</b></font></td>"
                TempoHTML = TempoHTML & "<TD>" & CStr(resultats.DataGridViewResultats(25, Rang).Value) & "</font></td>"
                ' Class and category come from inscrits, not the grid. compilManches(Rang, 0)
                ' gives the competitor's index, and rows 3 and 4 of inscrits hold the two values.
                ' compilManches must therefore list competitors in the same order as the grid
                ' rows.
                TempoHTML = TempoHTML & "<TD>" & inscrits(3, compilManches(Rang, 0)) & "</font></td>"
                TempoHTML = TempoHTML & "<TD>" & inscrits(4, compilManches(Rang, 0)) & "</font></td>"

                TempoHTML = TempoHTML & "<TD>" & CStr(resultats.DataGridViewResultats(26, Rang).Value) & "</font></td>"
            Next

            SignatureHTML()
            FicName.WriteLine(TempoHTML)
            ' Lets pending window messages run before the file is closed.
            Application.DoEvents()
            FicName.Close()

            MsgBox(trans("ExportTerm") & vbLf & trans("Fichier:") & " " & NomHTML, vbInformation)
            LogMessages(Now & " " & trans("ExportResultIndFic") & " " & NomHTML)
            ' Runs only after the success message and the log entry.
            TryToDisplayGeneratedFile(NomHTML)

        Catch ex As Exception
            MsgBox(trans("PbExport") & " " & ex.Message, MsgBoxStyle.Critical)
            listedeserreurs(ex.Message, trans("ResultIndiv") & " / Web")
            ' Closes the writer only if its constructor succeeded; the error is also passed to
            ' listedeserreurs, tagged with the ranking type.
            If FicName IsNot Nothing Then FicName.Close()
        End Try
    End Sub
#End Region


    Private Sub HTMLClassementEquip(ByVal NomHTML As String)
        Dim Rang, Col, Ncol, Col2 As Integer
        Dim FicName As StreamWriter = Nothing

        Try
            FicName = New StreamWriter(NomHTML, False, System.Text.Encoding.Default)

            EnteteHTML()

            TempoHTML = TempoHTML & laCompet.titre & "</P>"

            TempoHTML = TempoHTML & "<table style=""border-collapse: collapse; padding-left: 0; padding-right: 0"" bordercolor=""#111111"" cellpadding=""0"" cellspacing=""0""><tr bgcolor=red>"
            TempoHTML = TempoHTML & "<TD> " & trans("Pl") & ". </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Club") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Points") & " </font></td></tr>"

            Ncol = 3
            Col2 = resultats.DataGridViewResultats.Columns.Count
            For Rang = 0 To (resultats.DataGridViewResultats.RowCount - 1)
                TempoHTML = TempoHTML & "<tr>"
                ' Rows 0, 5, 10 and so on, that is the 1st, 6th and 11th place rows, are written
                ' in bold.
                If ((Rang Mod 5) = 0) Then
                    For Col = 0 To 2
                        TempoHTML = TempoHTML & "<TD><b>" & CStr(resultats.DataGridViewResultats(Col, Rang).Value) & "</font></b></td>"
                    Next
                Else
                    For Col = 0 To 2
                        TempoHTML = TempoHTML & "<TD>" & CStr(resultats.DataGridViewResultats(Col, Rang).Value) & "</font></td>"
                    Next
                End If
            Next

            SignatureHTML()
            FicName.WriteLine(TempoHTML)
            Application.DoEvents()
            FicName.Close()

            MsgBox(trans("ExportTerm") & vbLf & trans("Fichier:") & " " & NomHTML, vbInformation)
            LogMessages(Now & " " & trans("ExportResultEqFic") & " " & NomHTML)

            TryToDisplayGeneratedFile(NomHTML)

        Catch ex As Exception
            MsgBox(trans("PbExport") & " " & ex.Message, MsgBoxStyle.Critical)
            listedeserreurs(ex.Message, trans("ResultEq") & " / Web")
            If FicName IsNot Nothing Then FicName.Close()
        End Try

    End Sub

    Private Sub HTMLClassementManche(ByVal NomHTML As String)
        Dim Rang, Col, Col2 As Integer
        Dim FicName As StreamWriter = Nothing

        Try
            FicName = New StreamWriter(NomHTML, False, System.Text.Encoding.Default)

            EnteteHTML()

            ' The round title sits inside the marge120 span, so it is indented 120 px from the
            ' competition title.
            TempoHTML = TempoHTML & laCompet.titre & "<span class = ""marge120""> " & trans("Manche") & " " & QuelleMancheAffichee() & "</span></P>"

            TempoHTML = TempoHTML & "<table style=""border-collapse: collapse; padding-left: 0; padding-right: 0"" bordercolor=""#111111"" cellpadding=""0"" cellspacing=""0""><tr bgcolor=red>"
            TempoHTML = TempoHTML & "<TD> " & trans("Pl") & ". </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Num") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Prenom") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Nom") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Points") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Tours") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Classe") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Categorie") & " </font></td>"
            TempoHTML = TempoHTML & "<TD> " & trans("Club") & " </font></td></tr>"

            col2 = 9
            For Rang = 0 To (resultats.DataGridViewResultats.RowCount - 1)
                TempoHTML = TempoHTML & "<tr>"
                ' Nine grid columns are copied unchanged, matching the nine header cells.
                For Col = 0 To 8
                    TempoHTML = TempoHTML & "<TD>" & CStr(resultats.DataGridViewResultats(Col, Rang).Value) & "</font></td>"
                Next
            Next

            SignatureHTML()
            FicName.WriteLine(TempoHTML)
            Application.DoEvents()
            FicName.Close()

            MsgBox(trans("ExportTerm") & vbLf & trans("Fichier:") & " " & NomHTML, vbInformation)
            ' + binds tighter than &, so nManche + 1 is added before joining; for example, nManche
            ' = 0 logs round 1. The class name comes from listeClasses(nGroupe).
            LogMessages(Now & " " & trans("ExportResultManN") & " " & nManche + 1 & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("surFichier") & " " & NomHTML)
            TryToDisplayGeneratedFile(NomHTML)

        Catch ex As Exception
            MsgBox(trans("PbExport") & " " & ex.Message, MsgBoxStyle.Critical)
            listedeserreurs(ex.Message, trans("ResultMan") & " / Web")
            If FicName IsNot Nothing Then FicName.Close()
        End Try
    End Sub

    Private Sub EnteteHTML()
        ' Clearing the buffer here is what starts a new page.
        TempoHTML = Nothing
        TempoHTML = "<html><head><title> " & trans("ClasstWP") & " </title>"
        TempoHTML = TempoHTML & "<STYLE type=""text/css"" > "
        TempoHTML = TempoHTML & "<!--"
        TempoHTML = TempoHTML & "TD { border-top-style:solid;border-left-width:1; border-top-width:1; padding-left:3; padding-right:3;border-bottom-style:solid; border-bottom-width:1;height:30 ;font-family : Arial; font-size : 80%; text-align: center ; bordercolordark=""#000000"" bordercolor=""#000000"" }"
        TempoHTML = TempoHTML & "P { border-left-width:1;font-family : Arial; font-size : 130%; text-align: left}"
        TempoHTML = TempoHTML & ".marge120 {margin-left: 120px;}"
        TempoHTML = TempoHTML & ".marge30 {margin-left: 30px;}"
        TempoHTML = TempoHTML & "-->"
        TempoHTML = TempoHTML & "</STYLE>"
        TempoHTML = TempoHTML & "</head><body>"
        ' Opens a centered table and a paragraph; the caller's title line closes that paragraph.
        TempoHTML = TempoHTML & "<TABLE WIDTH=""75%"" ALIGN=""center""><TR><TD><P>"
        TempoHTML = TempoHTML & laCompet.club & "</br>"
        ' The date is written year/month/day from an, mois and jour, and is indented by the
        ' marge30 class.
        TempoHTML = TempoHTML & laCompet.ville & "<span class = ""marge30"">" & an & "/" & mois & "/" & jour & " </span></br>"
        TempoHTML = TempoHTML & laCompet.nom & "</br>"
    End Sub

    Private Sub SignatureHTML()
        ' Closes the results table, adds a small footer stamped with the export time as dd/MM/yy -
        ' HH:mm and a credit line, then ends the body.
        TempoHTML = TempoHTML & "</table><div align = left><font size=""1"" face=""Arial"">" & Now.ToString("dd/MM/yy") & " - " & Now.ToString("HH:mm") & "&nbsp;----&nbsp;WINDPOINTAGE multilingue Alain EXEMPLE - 2018 - Rev. Paul MODELE - FEDERATION</div></font></br></table></body>"
    End Sub

#End Region

End Module
