' Prints the results grid of one race, in landscape, at 28 rows per page. impression shows the
' print dialog, resets the page counter and starts printing. PrintDocument3_PrintPage then runs
' once per page and uses comptepages to choose the slice of grid rows to draw. lignedetitre and
' corpsdeliste fill the shared column strings, which the handler draws at fixed x offsets. Every
' page repeats the competition header, the column titles and the footer, and HasMorePages stays
' True until every grid row has been printed.
Imports System.Drawing.Printing

Public Class impressionunemanche

    Dim nblignesaimprimer, finpage1, debutpagesuiv, finpagesuiv, nbpagesenplus As Integer
    ''' <summary>
    ''' Column buffers shared by lignedetitre, corpsdeliste and the print handler; each caller fills
    ''' them first and then draws them.
    ''' </summary>
    Dim voile, nom, classe, categorie, club, depart, place, points, tours As String
    Dim pad As Char = Microsoft.VisualBasic.Chr(32)
    Dim manche As Integer
    ''' <summary>
    ''' Zero-based index of the page being printed. impression resets it and each PrintPage call
    ''' increments it.
    ''' </summary>
    Dim comptepages As Integer = 0
    Dim totalpages As Integer = 0
    ''' <summary>
    ''' Rows per page; both totalpages and the row slice of each page depend on it.
    ''' </summary>
    Dim lignesparpage As Integer = 28
    Public Sub calculetotalpages(ByVal totalignes As Integer)
        ' Rounds up, so 60 rows gives 60 / 28 = 2.14, which becomes 3 pages.
        totalpages = Math.Ceiling(totalignes / lignesparpage)
        quellemanche()
    End Sub
    Public Sub quellemanche()
        Dim a As Integer

        Dim color(10) As RadioButton

        ' Scans race buttons 1 to 20 and keeps the first one checked. If none is checked, manche
        ' keeps its previous value.
        For a = 1 To 20
            If resultats.RadioButtonManche(a).Checked = True Then
                manche = a
                Exit For
            End If
        Next

    End Sub
    Public Sub lignedetitre()
        ' Member access binds tighter than &, so only "." is padded to three characters and the
        ' label itself is never cut.
        place = trans("Pl") & ".".ToString.PadLeft(3, pad).Substring(0, 3)
        ' PadRight followed by Substring gives a fixed-width text, so a long label cannot run into
        ' the next column.
        voile = trans("Num").ToString.PadRight(6, pad).Substring(0, 6)
        nom = (trans("NOM") & " " & trans("Prenom")).ToString.PadRight(28, pad).Substring(0, 28)
        points = trans("Points").ToString.PadLeft(6, pad).Substring(0, 6)
        tours = trans("Tours").ToString.PadLeft(7, pad).Substring(0, 7)
        classe = trans("Classe").ToString.PadRight(15, pad).Substring(0, 15)
        categorie = trans("Categorie").ToString.PadRight(15, pad).Substring(0, 15)
        club = trans("Club").ToString.PadRight(30, pad).Substring(0, 30)
    End Sub
    Public Sub corpsdeliste(ByVal y As Integer)
        ' Reads grid row y, columns 0 to 8. Place, points and tours are padded but not truncated,
        ' so longer values print in full.
        place = resultats.DataGridViewResultats.Item(0, y).Value.ToString.PadLeft(3, pad)
        voile = resultats.DataGridViewResultats.Item(1, y).Value.ToString.PadRight(6, pad).Substring(0, 6)
        nom = (CStr(resultats.DataGridViewResultats.Item(2, y).Value) & " " & CStr(resultats.DataGridViewResultats.Item(3, y).Value)).ToString.PadRight(28, pad).Substring(0, 28)
        points = resultats.DataGridViewResultats.Item(4, y).Value.ToString.PadLeft(6, pad)
        tours = resultats.DataGridViewResultats.Item(5, y).Value.ToString.PadLeft(7, pad)
        classe = resultats.DataGridViewResultats.Item(6, y).Value.ToString.PadRight(15, pad).Substring(0, 15)
        categorie = resultats.DataGridViewResultats.Item(7, y).Value.ToString.PadRight(15, pad).Substring(0, 15)
        club = resultats.DataGridViewResultats.Item(8, y).Value.ToString.PadRight(30, pad).Substring(0, 30)
    End Sub
    Public Sub impression()
        Dim result1 As DialogResult
        ' The club column starts at x = 843, so the page is set to landscape before the dialog is
        ' shown.
        PrintDocument3.DefaultPageSettings.Landscape = True
        result1 = PrintDialog3.ShowDialog
        If result1 = DialogResult.Cancel Then
            Exit Sub
        Else
            ' Restarts at the first row, so a second print job does not continue from the last
            ' page count.
            comptepages = 0
            Me.PrintDocument3.Print()
        End If
    End Sub
    Private Sub PrintDocument3_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument3.PrintPage
        Dim Xpage, ypage As Integer
        Dim y, nligne As Integer
        Xpage = 60
        ypage = 140
        ' Index of the last row; nligne + 1 is the row count.
        nligne = resultats.DataGridViewResultats.RowCount - 1
        y = 0
        calculetotalpages(nligne + 1)
        e.Graphics.DrawString(laCompet.club, New Font("arial", 14, Drawing.FontStyle.Bold), Brushes.Black, Xpage, 36)
        e.Graphics.DrawString(laCompet.ville & "     " & an & "/" & mois & "/" & jour, New Font("arial", 12, Drawing.FontStyle.Bold), Brushes.Black, Xpage, 66)
        e.Graphics.DrawString(laCompet.nom, New Font("arial", 12, Drawing.FontStyle.Bold), Brushes.Black, Xpage, 88)
        ' Lists the ten class slots of group nGroupe, then the race number chosen by quellemanche.
        e.Graphics.DrawString(laCompet.titre & "    " & trans("Classe") & " " & groupeClasses(nGroupe, 0) & "  " & groupeClasses(nGroupe, 1) & "  " & groupeClasses(nGroupe, 2) & "  " & groupeClasses(nGroupe, 3) & "  " & groupeClasses(nGroupe, 4) & "  " & groupeClasses(nGroupe, 5) & "  " & groupeClasses(nGroupe, 6) & "  " & groupeClasses(nGroupe, 7) & "  " & groupeClasses(nGroupe, 8) & "  " & groupeClasses(nGroupe, 9) & " " & trans("Manche") & " " & manche, New Font("arial", 12, Drawing.FontStyle.Bold), Brushes.Black, Xpage, 110)
        lignedetitre()
        e.Graphics.DrawString(place, New Font("arial", 10, Drawing.FontStyle.Bold), Brushes.Black, Xpage, ypage)
        e.Graphics.DrawString(voile, New Font("arial", 10, Drawing.FontStyle.Bold), Brushes.Black, Xpage + 36, ypage)
        e.Graphics.DrawString(nom, New Font("arial", 10, Drawing.FontStyle.Bold), Brushes.Black, Xpage + 99, ypage)
        e.Graphics.DrawString(points, New Font("arial", 10, Drawing.FontStyle.Bold), Brushes.Black, Xpage + 360, ypage)
        e.Graphics.DrawString(tours, New Font("arial", 10, Drawing.FontStyle.Bold), Brushes.Black, Xpage + 423, ypage)
        e.Graphics.DrawString(classe, New Font("arial", 10, Drawing.FontStyle.Bold), Brushes.Black, Xpage + 495, ypage)
        e.Graphics.DrawString(categorie, New Font("arial", 10, Drawing.FontStyle.Bold), Brushes.Black, Xpage + 639, ypage)
        e.Graphics.DrawString(club, New Font("arial", 10, Drawing.FontStyle.Bold), Brushes.Black, Xpage + 783, ypage)
        ypage = ypage + 5
        e.Graphics.DrawString("_______________________________________________________________________________________________________________________", New Font("courier new", 10, Drawing.FontStyle.Bold), Brushes.Black, Xpage, ypage)
        ' The first data row starts at y = 165, and 28 rows end by 725, above the footer at 752.
        ypage = ypage + 20

        Dim policeligne As New Font("arial", 10, Drawing.FontStyle.Regular)
        ' With 60 rows, the third page (comptepages = 2) starts at row 56 and stops after row 59,
        ' because 56 + 4 is not below 60.
        Do While y < lignesparpage And ((comptepages * lignesparpage) + y < nligne + 1)
            ' y is incremented after the read, so the drawing below uses the row just loaded.
            corpsdeliste(y + (comptepages * lignesparpage))
            y = y + 1
            e.Graphics.DrawString(place, policeligne, Brushes.Black, Xpage, ypage)
            e.Graphics.DrawString(voile, policeligne, Brushes.Black, Xpage + 36, ypage)
            e.Graphics.DrawString(nom, policeligne, Brushes.Black, Xpage + 99, ypage)
            e.Graphics.DrawString(points, policeligne, Brushes.Black, Xpage + 360, ypage)
            e.Graphics.DrawString(tours, policeligne, Brushes.Black, Xpage + 423, ypage)
            e.Graphics.DrawString(classe, policeligne, Brushes.Black, Xpage + 495, ypage)
            e.Graphics.DrawString(categorie, policeligne, Brushes.Black, Xpage + 639, ypage)
            e.Graphics.DrawString(club, policeligne, Brushes.Black, Xpage + 783, ypage)
            ypage = ypage + 20
            ' Lets the window process pending messages while rows are drawn.
            Application.DoEvents()
        Loop
        policeligne.Dispose()
        ' Page number shown as comptepages + 1, because the counter is incremented further down.
        e.Graphics.DrawString("WINDPOINTAGE multilingue Jean DUPONT - " & 2018 & " - " & Date.Now.ToString("dd/MM/yy") & "  " & Date.Now.ToString("H:mm") & "        " + trans("Page") + " " & comptepages + 1 & "/" & totalpages, New Font("arial", 7, Drawing.FontStyle.Bold), Brushes.Black, 700, 752)
        e.Graphics.DrawString(trans("logicielBL") & " 2006-2010", New Font("arial", 7, Drawing.FontStyle.Bold), Brushes.Black, 700, 766)
        e.Graphics.DrawString(trans("AdaptMultMM") & " 2015-" & 2018, New Font("arial", 7, Drawing.FontStyle.Bold), Brushes.Black, 700, 780)

        comptepages = comptepages + 1
        ' With 60 rows, 28 < 60 and 56 < 60 request more pages, but 84 does not, so exactly three
        ' pages print.
        If (comptepages * lignesparpage) < (nligne + 1) Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
        ' Runs inside the page handler, so one log entry is written for each printed page.
        LogMessages(CStr(Now) & " " & trans("ImpressResMan"))
    End Sub

    Private Sub impressionunemanche_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the window title from the translated text.
        Me.Text = trans("ImpressResMan")

    End Sub

End Class
