' Prints the team results held in the results grid as portrait pages of up to 45 rows each.
' impression shows the print dialog, resets the page counter and starts printing. Each PrintPage
' event draws the competition header, the column titles from lignedetitre, the rows formatted by
' corpsdeliste and a footer showing page n of totalpages. The helpers and the page handler pass
' text through shared fields, and comptepages carries the position from one page event to the
' next, so it must be zero before Print starts.
Option Compare Text
Option Explicit On
Option Strict On

Public Class impressionsresultatsequip

    Dim nombrelignequip, nblignesaimprimer, finpage1, debutpagesuiv, finpagesuiv, nbpagesenplus As Integer
    ''' <summary>
    ''' Formatted text set by lignedetitre and corpsdeliste and then read by the page handler when
    ''' drawing.
    ''' </summary>
    Dim voile, nom, classe, categorie, club, depart, lignetitre, total, penal, lesmanches, place, libmanches As String
    Dim pad As Char = " "c
    Dim manche(declarations.nombreManches) As String
    Dim comptepages As Integer = 0
    Dim totalpages As Integer = 0
    ''' <summary>
    ''' Used both to limit the rows drawn per page and to compute the page total.
    ''' </summary>
    Dim lignesparpage As Integer = 45


    Sub calculetotalpages(ByVal totalignes As Integer)

        ' For example, 91 rows gives 91 / 45 = 2.02, which rounds up to 3 pages.
        totalpages = CInt(Math.Ceiling(totalignes / lignesparpage))

    End Sub

    Sub lignedetitre()

        ' Padding and then cutting gives each title exactly its column width, whatever length the
        ' translation has.
        place = declarations.trans("Place").ToString.PadRight(6, pad).Substring(0, 6)
        club = declarations.trans("Equipe").ToString.PadRight(30, pad).Substring(0, 30)
        total = declarations.trans("Points").ToString.PadLeft(6, pad).Substring(0, 6)

    End Sub

    ''' <summary>
    ''' y is the absolute grid row, not the row on the page. The rank is read only on every fifth
    ''' row. Other rows keep the previous value, but the page handler prints a blank in their place.
    ''' </summary>
    Sub corpsdeliste(ByVal y As Integer)

        If y Mod 5 = 0 Then
            If resultats.DataGridViewResultats.Item(0, y).Value Is Nothing Then
                place = CStr(0)
            Else
                place = resultats.DataGridViewResultats.Item(0, y).Value.ToString.PadLeft(3, pad)
            End If
        End If

        nom = resultats.DataGridViewResultats.Item(1, y).Value.ToString.PadRight(30, pad).Substring(0, 30)
        total = resultats.DataGridViewResultats.Item(2, y).Value.ToString.PadLeft(6, pad)

    End Sub

    Sub impression()

        PrintDocument3.DefaultPageSettings.Landscape = False
        Dim dialResult As DialogResult = PrintDialog3.ShowDialog()
        If dialResult = Windows.Forms.DialogResult.Cancel Then Exit Sub


        ' Restarts paging so a new print run begins at the first grid row.
        comptepages = 0
        PrintDocument3.Print()

    End Sub


    Private Sub PrintDocument3_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument3.PrintPage

        Dim i, lignesalire As Integer
        Dim entx As Integer = 140
        Dim enty As Integer = 80


        ' lignesalire is the index of the last row, so the row count is lignesalire + 1.
        lignesalire = resultats.DataGridViewResultats.RowCount - 1
        i = 0
        calculetotalpages(lignesalire + 1)

        e.Graphics.DrawString(laCompet.club, New Font("arial", 14, FontStyle.Bold), Brushes.Black, CSng(enty), 36)
        e.Graphics.DrawString(laCompet.ville & "     " & an & "/" & mois & "/" & jour, New Font("arial", 12, FontStyle.Bold), Brushes.Black, CSng(enty), 66)
        e.Graphics.DrawString(laCompet.nom, New Font("arial", 12, FontStyle.Bold), Brushes.Black, CSng(enty), 88)
        e.Graphics.DrawString(laCompet.titre & "   " & trans("Classe") & " " & groupeClasses(declarations.nGroupe, 0) & "  " & groupeClasses(declarations.nGroupe, 1) & "  " & groupeClasses(declarations.nGroupe, 2) & "  " & groupeClasses(declarations.nGroupe, 3) & "  " & groupeClasses(declarations.nGroupe, 4) & "  " & groupeClasses(declarations.nGroupe, 5) & "  " & groupeClasses(declarations.nGroupe, 6) & "  " & groupeClasses(declarations.nGroupe, 7) & "  " & groupeClasses(declarations.nGroupe, 8) & "  " & groupeClasses(declarations.nGroupe, 9), New Font("arial", 12, FontStyle.Bold), Brushes.Black, CSng(enty), 110)

        'entete de departs
        '---------------------------------------------------------------------------
        lignedetitre()
        e.Graphics.DrawString(place, New Font("arial", 10, FontStyle.Bold), Brushes.Black, CSng(enty), entx)
        e.Graphics.DrawString(club, New Font("arial", 10, FontStyle.Bold), Brushes.Black, CSng(enty + 55), entx)
        e.Graphics.DrawString(total, New Font("arial", 10, FontStyle.Bold), Brushes.Black, CSng(enty + 407), entx)

        ' entx serves as the vertical position and enty as the horizontal one, so each drawn line
        ' moves entx down.
        entx = entx + 5
        e.Graphics.DrawString("_______________________________________________________________________________________________________________________", New Font("courier new", 10, FontStyle.Bold), Brushes.Black, CSng(enty), entx)
        entx = entx + 20
        'tableau
        '---------------------------------------------------------------------------
        Using policegras As New Font("arial", 12, FontStyle.Bold), policenormale As New Font("arial", 10, FontStyle.Regular)
        ' Stops at the page limit or the end of the grid. With 91 rows, the second page
        ' (comptepages = 1) draws rows 45 to 89 and the third draws row 90 alone.
        While i < lignesparpage And comptepages * lignesparpage + i < lignesalire + 1

            corpsdeliste(i + comptepages * lignesparpage)
            ' Because 45 is a multiple of 5, i Mod 5 equals the absolute row Mod 5, so the bold
            ' lines match the rows where corpsdeliste read a rank.
            If i Mod 5 = 0 Then
                e.Graphics.DrawString(place, policegras, Brushes.Black, CSng(enty), entx)
                e.Graphics.DrawString(nom, policegras, Brushes.Black, CSng(enty + 55), entx)
                e.Graphics.DrawString(total, policegras, Brushes.Black, CSng(enty + 396), entx)
            Else
                e.Graphics.DrawString(" ", policenormale, Brushes.Black, CSng(enty), entx)
                e.Graphics.DrawString(nom, policenormale, Brushes.Black, CSng(enty + 55), entx)
                e.Graphics.DrawString(total, policenormale, Brushes.Black, CSng(enty + 407), entx)
            End If

            i = i + 1
            entx = entx + 20
            Application.DoEvents()

        End While
        End Using

        e.Graphics.DrawString("WINDPOINTAGE multilingue Paul MARTIN - " & 2018 & " - " & (DateTime.Now).ToString("dd/MM/yy") & "  " & (DateTime.Now).ToString("H:mm") & "     " & trans("Page") & (comptepages + 1) & "/" & totalpages, New Font("arial", 7, FontStyle.Bold), Brushes.Black, CSng(360), CSng(1080))
        e.Graphics.DrawString(trans("logicielBL") & " 2006-2010", New Font("arial", 7, FontStyle.Bold), Brushes.Black, CSng(360), CSng(1094))
        e.Graphics.DrawString(trans("AdaptMultMM") & " 2015-" & 2018, New Font("arial", 7, FontStyle.Bold), Brushes.Black, CSng(360), CSng(1108))

        comptepages = comptepages + 1

        ' With 91 rows, after the second page 90 < 91 asks for another page, and after the third
        ' page 135 is not below 91, so printing ends.
        If comptepages * lignesparpage < lignesalire + 1 Then e.HasMorePages = True Else e.HasMorePages = False

        LogMessages(CStr(Now) & " " & trans("ImpressResEq"))

    End Sub

    Private Sub impressionsresultatsequip_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Sets the window caption from the translation table.
        Me.Text = trans("ImpressResEq")

    End Sub

End Class
