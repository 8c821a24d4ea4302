' Prints the individual results as a landscape table, one ranked competitor per row, split over as
' many pages as needed. impression resets the page counter and starts the print job. Each
' PrintPage event then picks a layout from the number of races and the marqProclam flag, draws the
' competition header and the column titles from lignedetitre, and fills rows through corpsdeliste,
' which reads compilManches and inscrits. The fields hold the padded cell texts of the current
' row, so corpsdeliste must run just before each row is drawn, and comptepages carries the page
' position from one PrintPage call to the next.
Option Compare Text

Imports System.Drawing.Printing

Public Class impressionsresultatsindiv
    'impression des resultats
    Dim nblignesaimprimer, finpage1, debutpagesuiv, finpagesuiv, nbpagesenplus As Integer
    ''' <summary>
    ''' Cell texts for the title row or the current row, rewritten by lignedetitre and corpsdeliste
    ''' before every drawing.
    ''' </summary>
    Dim voile, nom, classe, categorie, club, depart, lignetitre, place, total, penal, lesmanches As String
    Dim libmanches As String
    Dim pad As Char = " "c
    ''' <summary>
    ''' Indexes 0 to 20; only the first nombreManches entries are filled and drawn.
    ''' </summary>
    Dim manche(20) As String
    ''' <summary>
    ''' Zero-based count of pages already printed; it picks which rows the next page prints and is
    ''' reset in impression.
    ''' </summary>
    Dim comptepages As Integer = 0
    Dim totalpages As Integer = 0
    ''' <summary>
    ''' These defaults equal the layout for up to ten races; PrintPage overwrites them on every
    ''' page.
    ''' </summary>
    Dim lignesparpage As Integer = 28
    ''' <summary>
    ''' Font size in points for titles and rows.
    ''' </summary>
    Dim dix As Integer = 10
    ''' <summary>
    ''' Row height in hundredths of an inch.
    ''' </summary>
    Dim vingt As Integer = 20
    ''' <summary>
    ''' Hundredths of an inch per column unit when placing columns.
    ''' </summary>
    Dim coef As Double = 8
    Public Sub calculetotalpages(ByVal totalignes As Integer)
        ' The division is floating point, so a partial page rounds up: 45 rows at 28 per page
        ' gives 1.6, which becomes 2.
        totalpages = Math.Ceiling(totalignes / lignesparpage)
    End Sub
    Public Sub lignedetitre()
        ' Each label is padded, then cut to a fixed width, so it never spills into the next
        ' column.
        place = (trans("Pl") + ".").ToString.PadLeft(3, pad).Substring(0, 3)
        voile = trans("Num").ToString.PadRight(6, pad).Substring(0, 6)
        ' The Proclaim layout shows first name first and gives wider name and club fields (33 and
        ' 30 characters instead of 28 and 20).
        If marqProclam = True Then 'marque-proclams
            nom = (trans("Prenom") + " " + trans("NOM")).ToString.PadRight(33, pad).Substring(0, 33)
            club = trans("Club").ToString.PadRight(30, pad).Substring(0, 30)
        Else
            nom = (trans("NOM") + " " + trans("Prenom")).ToString.PadRight(28, pad).Substring(0, 28)
            club = trans("Club").ToString.PadRight(20, pad).Substring(0, 20)
        End If
        For w = 0 To nombreManches - 1
            ' Race headers are the numbers 1 to nombreManches, right-aligned in three characters.
            manche(w) = (w + 1).ToString.PadLeft(3, pad).Substring(0, 3)
        Next
        total = trans("Total").ToString.PadLeft(5, pad).Substring(0, 5)
        penal = trans("P.").ToString.PadLeft(3, pad).Substring(0, 3)
        classe = trans("Classe").ToString.PadRight(9, pad).Substring(0, 9)
        categorie = trans("Categorie").ToString.PadRight(9, pad).Substring(0, 9)
    End Sub
    Public Sub corpsdeliste(ByVal y As Integer)
        ' Row y of compilManches: column 0 indexes inscrits, 1 to nombreManches hold race scores,
        ' 21 the total and 22 the place; these are padded but not cut, so longer values widen the
        ' text.
        place = compilManches(y, 22).ToString.PadLeft(3, pad)
        ' inscrits rows used: 5 sail number, 1 and 2 name parts, 6 club, 7 penalty, 3 class, 4
        ' category.
        voile = inscrits(5, compilManches(y, 0)).ToString.PadRight(6, pad).Substring(0, 6)
        If marqProclam = True Then 'marque-proclams
            nom = (inscrits(2, compilManches(y, 0)) + " " + inscrits(1, compilManches(y, 0))).ToString.PadRight(33, pad).Substring(0, 33)
            club = inscrits(6, compilManches(y, 0)).ToString.PadRight(30, pad).Substring(0, 30)
        Else
            nom = (inscrits(1, compilManches(y, 0)) + " " + inscrits(2, compilManches(y, 0))).ToString.PadRight(28, pad).Substring(0, 28)
            club = inscrits(6, compilManches(y, 0)).ToString.PadRight(20, pad).Substring(0, 20)
        End If
        For w = 0 To nombreManches - 1
            manche(w) = compilManches(y, w + 1).ToString.PadLeft(3, pad)
        Next
        total = compilManches(y, 21).ToString.PadLeft(5, pad)
        ' Without a penalty value, three spaces keep the column width.
        If inscrits(7, compilManches(y, 0)) <> Nothing Then
            penal = inscrits(7, compilManches(y, 0)).ToString.PadLeft(3, pad)
        Else
            penal = " ".PadLeft(3, pad)
        End If
        classe = inscrits(3, compilManches(y, 0)).ToString.PadRight(9, pad).Substring(0, 9)
        categorie = inscrits(4, compilManches(y, 0)).ToString.PadRight(9, pad).Substring(0, 9)
    End Sub
    'impression résultats
    Public Sub impression()
        PrintDocument3.DefaultPageSettings.Landscape = True
        Dim DialogResult As DialogResult = PrintDialog3.ShowDialog()
        If DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        ' Reset so the first PrintPage event starts at row 0 and numbers the page 1; otherwise a
        ' second print would carry on from the previous job's count.
        comptepages = 0
        ' Print raises PrintPage once per page until HasMorePages is false.
        PrintDocument3.Print()
    End Sub
    Private Sub PrintDocument3_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument3.PrintPage
        ' cette méthode dessine à l'écran la page à imprimer
        ' elle est appelée une fois pour chaque page à imprimer
        ' l'unité de mesure du dessin est le 1/100 de pouces  
        Dim j, i As Integer
        Dim w As Integer

        ' y is the vertical pen position and i the left margin, both in hundredths of an inch.
        Dim y As Integer = 140
        i = 60

        ' The rows come from compilManches, which holds the individual ranking whatever view the grid
        ' shows (Proclaim prints it from the team view too), so its count is nombreAClasser.
        Dim derlig As Integer = nombreAClasser - 1
        j = 0
        ' The layout is chosen again on every page: more races shrink the font, column scale and
        ' row height so the table fits, and more rows fit per page; 12 races, for example, give 9
        ' point text, scale 7.1 and 31 rows.
        If marqProclam = False Then
            If nombreManches > 14 Then
                dix = 8
                coef = 6.2
                vingt = 16
                lignesparpage = 34
            ElseIf nombreManches > 10 Then
                dix = 9
                coef = 7.1
                vingt = 18
                lignesparpage = 31
            Else
                dix = 10
                coef = 8
                vingt = 20
                lignesparpage = 28
            End If
        Else
            ' With the Proclaim layout no race columns are drawn, so the text is larger and only
            ' 20 rows fit, each followed by a rule.
            dix = 12
            coef = 10
            vingt = 21
            lignesparpage = 20
        End If
        ' Computed after the layout because lignesparpage may differ from its default of 28.
        calculetotalpages(derlig + 1)
        e.Graphics.DrawString(laCompet.club, _
          New Font("arial", 14, FontStyle.Bold), Brushes.Black, i, 36)
        e.Graphics.DrawString(laCompet.ville + "     " + an + "/" + mois + "/" + jour, _
          New Font("arial", 12, FontStyle.Bold), Brushes.Black, i, 66)
        e.Graphics.DrawString(laCompet.nom, _
          New Font("arial", 12, FontStyle.Bold), Brushes.Black, i, 88)
        ' The title lists the ten class names of group nGroupe.
        e.Graphics.DrawString(laCompet.titre + "    " + trans("Classe") + " " + groupeClasses(nGroupe, 0) + "  " + groupeClasses(nGroupe, 1) + "  " + groupeClasses(nGroupe, 2) + "  " + groupeClasses(nGroupe, 3) + "  " + groupeClasses(nGroupe, 4) + "  " + groupeClasses(nGroupe, 5) + "  " + groupeClasses(nGroupe, 6) + "  " + groupeClasses(nGroupe, 7) + "  " + groupeClasses(nGroupe, 8) + "  " + groupeClasses(nGroupe, 9), _
          New Font("arial", 12, FontStyle.Bold), Brushes.Black, i, 110)
        'dessiner la ligne de titre du tableau
        lignedetitre()

        e.Graphics.DrawString(place, _
          New Font("arial", dix, FontStyle.Bold), Brushes.Black, i, y)
        e.Graphics.DrawString(voile, _
          New Font("arial", dix, FontStyle.Bold), Brushes.Black, i + CInt(4 * coef), y)
        e.Graphics.DrawString(nom, _
          New Font("arial", dix, FontStyle.Bold), Brushes.Black, i + CInt(11 * coef), y)
        'c'est ici que la chose se corse
        If marqProclam = False Then
            For w = 0 To nombreManches - 1
                ' Race w goes at unit 42 + 4w, so with coef 8 the first race is at 60 + 336 = 396.
                e.Graphics.DrawString(manche(w), _
            New Font("arial", dix, FontStyle.Bold), Brushes.Black, i + CInt((37 + 4 * w + 5) * coef), y)
            Next
            ' After the For loop, w equals nombreManches, so the total lands in the slot after the
            ' last race: with 10 races, (42 + 40) * 8 = 656, plus the margin gives 716. The later
            ' columns count from the same w.
            e.Graphics.DrawString(total, _
           New Font("arial", dix, FontStyle.Bold), Brushes.Black, i + CInt((37 + 4 * w + 5) * coef), y)
            e.Graphics.DrawString(penal, _
           New Font("arial", dix, FontStyle.Bold), Brushes.Black, i + CInt((37 + 4 * w + 5 + 6) * coef), y)
            e.Graphics.DrawString(classe, _
       New Font("arial", dix, FontStyle.Bold), Brushes.Black, i + CInt((37 + 4 * w + 5 + 3 + 7) * coef), y)
            e.Graphics.DrawString(categorie, _
        New Font("arial", dix, FontStyle.Bold), Brushes.Black, i + CInt((37 + 4 * w + 5 + 3 + 9 + 8) * coef), y)
            e.Graphics.DrawString(club, _
        New Font("arial", dix, FontStyle.Bold), Brushes.Black, i + CInt((37 + 4 * w + 5 + 3 + 9 + 9 + 9) * coef), y)
        Else
            e.Graphics.DrawString(club, _
            New Font("arial", dix, FontStyle.Bold), Brushes.Black, i + CInt((45) * coef), y)
            e.Graphics.DrawString(classe, _
       New Font("arial", dix, FontStyle.Bold), Brushes.Black, i + CInt((76) * coef), y)
            e.Graphics.DrawString(categorie, _
        New Font("arial", dix, FontStyle.Bold), Brushes.Black, i + CInt((86) * coef), y)
        End If

        'impression ligne
        'TIRET
        If marqProclam = False Then
            ' Integer division: vingt 20 lowers the rule by 6 hundredths, and in the Proclaim
            ' layout vingt 21 lowers it by 7.
            y = y + vingt * 30 \ 100
        Else
            y = y + vingt * 35 \ 100
        End If
        e.Graphics.DrawString("_______________________________________________________________________________________________________________________", _
        New Font("courier new", 10, FontStyle.Bold), Brushes.Black, i, y)
        If marqProclam = False Then
            y = y + vingt + 4
        Else
            y = y + vingt
        End If

        Dim policeLigne As New Font("arial", dix)
        ' The overall row is comptepages * lignesparpage + j, so at 28 rows per page the second
        ' page prints rows 28 to 55 and stops early once the last row is printed.
        Do Until j >= lignesparpage Or (comptepages * lignesparpage + j) >= derlig + 1
            'place suivante
            corpsdeliste(j + (comptepages * lignesparpage))
            'ligne suivante
            j = j + 1

            'impression du contenu du tableau
            e.Graphics.DrawString(place, _
                policeLigne, Brushes.Black, i, y)
            e.Graphics.DrawString(voile, _
              policeLigne, Brushes.Black, i + CInt(4 * coef), y)
            e.Graphics.DrawString(nom, _
              policeLigne, Brushes.Black, i + CInt(11 * coef), y)
            'c'est ici que la chose se corse
            If marqProclam = False Then
                For w = 0 To nombreManches - 1
                    e.Graphics.DrawString(manche(w), _
                    policeLigne, Brushes.Black, i + CInt((37 + 4 * w + 5) * coef), y)
                Next
                e.Graphics.DrawString(total, _
                policeLigne, Brushes.Black, i + CInt((37 + 4 * w + 5) * coef), y)
                e.Graphics.DrawString(penal, _
                policeLigne, Brushes.Black, i + CInt((37 + 4 * w + 5 + 6) * coef), y)
                e.Graphics.DrawString(classe, _
           policeLigne, Brushes.Black, i + CInt((37 + 4 * w + 5 + 3 + 7) * coef), y)
                e.Graphics.DrawString(categorie, _
            policeLigne, Brushes.Black, i + CInt((37 + 4 * w + 5 + 3 + 9 + 8) * coef), y)
                e.Graphics.DrawString(club, _
            policeLigne, Brushes.Black, i + CInt((37 + 4 * w + 5 + 3 + 9 + 9 + 9) * coef), y)
            Else
                e.Graphics.DrawString(club, _
                policeLigne, Brushes.Black, i + CInt((45) * coef), y)
                e.Graphics.DrawString(classe, _
           policeLigne, Brushes.Black, i + CInt((76) * coef), y)
                e.Graphics.DrawString(categorie, _
            policeLigne, Brushes.Black, i + CInt((86) * coef), y)
            End If
            If marqProclam = False Then
                y = y + vingt
            Else
                y = y + vingt * 30 \ 100
                e.Graphics.DrawString("_______________________________________________________________________________________________________________________", _
                New Font("courier new", 10, FontStyle.Bold), Brushes.Black, i, y)
                y = y + vingt
            End If

            ' Lets the form handle pending messages between rows.
            Application.DoEvents()
        Loop
        ' The row font is shared by all rows of the page, so it is released only once they are
        ' drawn.
        policeLigne.Dispose()

        ' The page number adds 1 because comptepages is advanced only after the footer.
        e.Graphics.DrawString("WINDPOINTAGE multilingue Paul MARTIN - " & 2018 & " - " & Date.Now.ToString("dd/MM/yy") & "  " & Date.Now.ToString("H:mm") & "        " & trans("Page") & " " & (comptepages + 1) & "/" & totalpages, _
        New Font("arial", 7, FontStyle.Bold), Brushes.Black, 700, 752)
        e.Graphics.DrawString(trans("logicielBL") + " 2006-2010", _
        New Font("arial", 7, FontStyle.Bold), Brushes.Black, 700, 766)
        e.Graphics.DrawString(trans("AdaptMultMM") & " 2015" & "-" & 2018, _
        New Font("arial", 7, FontStyle.Bold), Brushes.Black, 700, 780)
        comptepages = comptepages + 1

        ' With 45 rows at 28 per page: after page 1, 28 < 45, so another page follows; after page
        ' 2, 56 is not below 45, and printing stops.
        If (comptepages * lignesparpage) < derlig + 1 Then
            ' d'autres pages restent à imprimer
            e.HasMorePages = True
        Else
            ' cela vient d'être la dernière page, 
            ' ne pas indiquer qu'il en reste à imprimer
            e.HasMorePages = False
        End If
        'fin impression résultats courant
        'enregistrer code erreur avec indication du code  trans("ImpressResInd") en langue
        LogMessages(Now() & " " & trans("ImpressResInd"))
    End Sub

    ''' <summary>
    ''' The window title is taken from the translation table when the form loads.
    ''' </summary>
    Private Sub impressionsresultatsindiv_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'mettre a jour valeurs au chargement de modif form
        Me.Text = trans("ImpressResInd")
    End Sub
End Class
