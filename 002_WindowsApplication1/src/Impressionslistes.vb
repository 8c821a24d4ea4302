' Prints the Inscriptions registration grid as a landscape list with 28 rows per page. impression
' resets the page counter and starts the print job. The PrintPage handler then runs once per page:
' it draws the competition header, a translated title line from lignedetitre, and up to 28 rows,
' each loaded into the shared padded fields by corpsdeliste. The page counter comptepages and the
' fields nom, voile, depart, classe, categorie and club are class state shared by these calls, so
' each field must be filled just before it is drawn. Option Compare Text makes the string
' comparisons in this class case-insensitive.
Option Compare Text
Public Class Impressionslistes

  Dim nblignesaimprimer As Integer
  Dim finpage1 As Integer
  Dim debutpagesuiv As Integer
  Dim finpagesuiv As Integer
  Dim nbpagesenplus As Integer

  ''' <summary>
  ''' Padded, fixed-width text of the current row or title line; set by lignedetitre or corpsdeliste
  ''' and drawn right after by the PrintPage handler.
  ''' </summary>
  Dim voile, nom As String
  Dim classe As String
  Dim categorie As String
  Dim club As String
  Dim depart As String
  Dim pad As Char = " "
  ''' <summary>
  ''' Zero-based index of the page being drawn. It is kept across PrintPage calls and reset to 0 by
  ''' impression, so each page starts at row comptepages * lignesparpage.
  ''' </summary>
  Dim comptepages As Integer = 0
  Dim totalpages As Integer = 0
  ''' <summary>
  ''' Rows per page; both the row loop and the page total divide by it.
  ''' </summary>
  Dim lignesparpage As Integer = 28

  Public Sub calculetotalpages(ByVal totalignes As Integer)
    ' The / operator yields a Double, so Ceiling rounds any partial page up: 60 rows give 60 / 28
    ' = 2.14, hence 3 pages; zero rows give 0.
    totalpages = CInt(Math.Ceiling(totalignes / lignesparpage))
  End Sub
  Public Sub lignedetitre()
    ' Each title is padded with spaces and then cut to the same width as the matching data field
    ' in corpsdeliste, for example 28 characters for the name, so a longer translation is
    ' truncated.
    nom = (trans("NOM") & " " & trans("Prenom")).ToString.PadRight(28, pad).Substring(0, 28)
    voile = trans("Num").ToString.PadRight(6, pad).Substring(0, 6)
    depart = trans("PlacesDepart").ToString.PadRight(24, pad).Substring(0, 24)
    classe = trans("Classe").ToString.PadRight(15, pad).Substring(0, 15)
    categorie = trans("Categorie").ToString.PadRight(15, pad).Substring(0, 15)
    club = trans("Club").ToString.PadRight(30, pad).Substring(0, 30)
  End Sub
  ''' <summary>
  ''' y is the zero-based grid row; grid columns 1 to 7 fill the same fields as the title line, each
  ''' cut to the title's width.
  ''' </summary>
  Public Sub corpsdeliste(ByVal y As Integer)
    voile = Inscriptions.DataGridView1.Item(5, y).Value.ToString.PadRight(6, pad).Substring(0, 6)
    nom = (CStr(Inscriptions.DataGridView1.Item(1, y).Value) & " " & CStr(Inscriptions.DataGridView1.Item(2, y).Value)).ToString.PadRight(28, pad).Substring(0, 28)
    classe = Inscriptions.DataGridView1.Item(3, y).Value.ToString.PadRight(15, pad).Substring(0, 15)
    categorie = Inscriptions.DataGridView1.Item(4, y).Value.ToString.PadRight(15, pad).Substring(0, 15)
    club = Inscriptions.DataGridView1.Item(6, y).Value.ToString.PadRight(30, pad).Substring(0, 30)
    ' CStr of an empty cell gives Nothing, which equals vbNullString, so a blank departure cell is
    ' drawn as 24 spaces and ToString is never called on it.
    If CStr(Inscriptions.DataGridView1.Item(7, y).Value) <> vbNullString Then
      depart = Inscriptions.DataGridView1.Item(7, y).Value.ToString.PadRight(24, pad).Substring(0, 24)
    Else
      depart = " ".PadRight(24, pad)
    End If

  End Sub

  Public Sub impression()


    PrintDocument3.DefaultPageSettings.Landscape = True
    ' A cancel leaves comptepages untouched and prints nothing.
    Dim answer As DialogResult = PrintDialog3.ShowDialog
    If answer = DialogResult.Cancel Then Exit Sub
    ' The reset must come before Print, because the handler continues from whatever page
    ' comptepages holds.
    comptepages = 0
    PrintDocument3.Print()


  End Sub

  ''' <summary>
  ''' PrintDocument3 raises this once per page until HasMorePages is set to False.
  ''' </summary>
  Private Sub PrintDocument3_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument3.PrintPage

    'Caractéristique colonne
    Dim cury As Integer = 140

    Dim curx As Integer = 60
    Dim compteur, tableaudesies() As Integer
    ' Left x positions of the six columns, in the order name, sail number, departure, class,
    ' category, club.
    Dim tableauxinit(5) As Integer
    tableauxinit(0) = 60
    tableauxinit(1) = 310
    tableauxinit(2) = 385
    tableauxinit(3) = 543
    tableauxinit(4) = 648
    tableauxinit(5) = 794
    tableaudesies = tableauxinit
    Dim V3 As Integer

    V3 = Inscriptions.DataGridView1.RowCount - 1
    compteur = 0

    ' Recomputed on every page from the current grid row count; the footer's page total uses it.
    calculetotalpages(V3 + 1)

    Dim police14G As New Font("arial", 14, FontStyle.Bold)
    Dim police12G As New Font("arial", 12, FontStyle.Bold)
    Dim police10G As New Font("arial", 10, FontStyle.Bold)
    Dim police10 As New Font("arial", 10, FontStyle.Regular)
    Dim policeCourier As New Font("courier new", 10, FontStyle.Bold)
    Dim police7G As New Font("arial", 7, FontStyle.Bold)

    e.Graphics.DrawString(laCompet.club, police14G, Brushes.Black, curx, 36)
    e.Graphics.DrawString(laCompet.ville & "     " & an & "/" & mois & "/" & jour, police12G, Brushes.Black, curx, 66)
    e.Graphics.DrawString(laCompet.nom, police12G, Brushes.Black, curx, 88)
    e.Graphics.DrawString(laCompet.titre & "      " & ClasseSelectionnées() & "  -  " & CategorieSelectionnées(), police12G, Brushes.Black, curx, 110)
    lignedetitre()

    e.Graphics.DrawString(nom, police10G, Brushes.Black, tableaudesies(0), cury)
    e.Graphics.DrawString(voile, police10G, Brushes.Black, tableaudesies(1), cury)
    e.Graphics.DrawString(depart, police10G, Brushes.Black, tableaudesies(2), cury)
    e.Graphics.DrawString(classe, police10G, Brushes.Black, tableaudesies(3), cury)
    e.Graphics.DrawString(categorie, police10G, Brushes.Black, tableaudesies(4), cury)
    e.Graphics.DrawString(club, police10G, Brushes.Black, tableaudesies(5), cury)

    cury = cury + 5
    e.Graphics.DrawString("_______________________________________________________________________________________________________________________", policeCourier, Brushes.Black, curx, cury)
    cury = cury + 20

    ' Stops after 28 rows or at the last grid row. The absolute row is comptepages * 28 +
    ' compteur, so the third row of the second page is 1 * 28 + 2 = 30.
    While compteur < lignesparpage And comptepages * lignesparpage + compteur < V3 + 1

        corpsdeliste(compteur + comptepages * lignesparpage)
        compteur = compteur + 1

        e.Graphics.DrawString(nom, police10, Brushes.Black, tableaudesies(0), cury)
        e.Graphics.DrawString(voile, police10G, Brushes.Black, tableaudesies(1), cury)
        e.Graphics.DrawString(depart, police10, Brushes.Black, tableaudesies(2), cury)
        e.Graphics.DrawString(classe, police10, Brushes.Black, tableaudesies(3), cury)
        e.Graphics.DrawString(categorie, police10, Brushes.Black, tableaudesies(4), cury)
        e.Graphics.DrawString(club, police10, Brushes.Black, tableaudesies(5), cury)

        cury = cury + 20
        ' Lets the window process pending messages between rows.
        Application.DoEvents()
      End While

    ' Footer with the print date, the time, and the page number out of totalpages.
    e.Graphics.DrawString("WINDPOINTAGE multilingue Paul MARTIN - " & 2018 & " - " & Date.Now.ToString("dd/MM/yy") & "  " & Date.Now.ToString("H:mm") & "        Page " & comptepages + 1 & "/" & totalpages, police7G, Brushes.Black, 700, 752)
    e.Graphics.DrawString(trans("logicielBL") & " " & 2006 & "-" & 2010, police7G, Brushes.Black, 700, 766)
    e.Graphics.DrawString(trans("AdaptMultMM") & " " & 2015 & "-" & 2018, police7G, Brushes.Black, 700, 780)
    police14G.Dispose()
    police12G.Dispose()
    police10G.Dispose()
    police10.Dispose()
    policeCourier.Dispose()
    police7G.Dispose()
    comptepages = comptepages + 1
    ' With 30 rows, after page 1 comptepages is 1 and 28 < 30, so another page follows; after page
    ' 2, 56 >= 30 ends the job.
    If comptepages * lignesparpage < V3 + 1 Then
      e.HasMorePages = True
    Else
      e.HasMorePages = False
    End If
  End Sub

  ''' <summary>
  ''' Returns empty when nothing is selected. Returns the all-categories text when the item at
  ''' SelectedIndex is that entry. Otherwise returns every selected item joined by " - ".
  ''' </summary>
  Function CategorieSelectionnées() As String
    Dim select1 As String
    Dim compteur As Integer
    CategorieSelectionnées = Nothing

    If Inscriptions.ListBox1.SelectedIndex < 0 Then Return String.Empty
    select1 = CStr(Inscriptions.ListBox1.Items.Item(Inscriptions.ListBox1.SelectedIndex))
    If select1 = trans("ToutesCateg") Then
      Return trans("ToutesCateg")

    Else

      For compteur = 0 To Inscriptions.ListBox1.SelectedItems.Count - 1
        CategorieSelectionnées = CategorieSelectionnées & " - " & Inscriptions.ListBox1.SelectedItems(compteur).ToString
      Next compteur
      ' Remove(0, 3) drops the " - " added before the first item: selections A and B build " - A -
      ' B" and return "A - B".
      Return CategorieSelectionnées.Remove(0, 3)
    End If
  End Function

  Function ClasseSelectionnées() As String
    Dim select1 As String
    Dim compteur As Integer
    ClasseSelectionnées = Nothing

    ' Same scheme as CategorieSelectionnées, applied to ListBox2 and the all-classes entry.
    If Inscriptions.ListBox2.SelectedIndex < 0 Then Return String.Empty
    select1 = CStr(Inscriptions.ListBox2.Items.Item(Inscriptions.ListBox2.SelectedIndex))
    If select1 = trans("ToutesCla") Then
      Return trans("ToutesCla")

    Else

      For compteur = 0 To Inscriptions.ListBox2.SelectedItems.Count - 1
        ClasseSelectionnées = ClasseSelectionnées & " - " & Inscriptions.ListBox2.SelectedItems(compteur).ToString
      Next compteur
      Return ClasseSelectionnées.Remove(0, 3)
    End If
  End Function

  Private Sub Impressionslistes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.Text = trans("ImpressListInscr")
  End Sub
End Class
