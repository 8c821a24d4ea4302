' Builds the overall standings of the current group across its races. general marks the entrants
' to rank through extraireclasseaclasser and extrairecategorieaclasser. It then replays each
' race's ranking from pointage to store every entrant's place, totals the best places with
' totaliserlespoints, sorts the rows by total and breaks ties with departager. All of it lives in
' compilManches, one row per entrant: column 0 holds the entrant's index in inscrits (0 if not
' ranked), columns 1 to 20 the place in each race, column 21 the total and column 22 the rank.
' Verifclasseaclasser and verifcategorieaclasser apply the same class and category filter to one
' entrant of the current race's scoring list, and Option Compare Text makes their = string
' comparisons case-insensitive.
Option Compare Text
Imports System.Math
Imports GemBox.Spreadsheet

Module classementgeneral
    '***************csomparaison cumul des  manches*****************
    Public compilManches(declarations.nbInscrits + 1, 23) As Integer
    ''' <summary>
    ''' Number of best races kept in each total, derived in general from the race count and
    ''' optRegleChar; departager compares that many places.
    ''' </summary>
    Public nombreManchesACompter As Integer
    ''' <summary>
    ''' Accepts an entrant when the first selected class is the translated Scratch entry, or when
    ''' its class (inscrits row 3) equals one of the selected classes before the first Nothing;
    ''' accepted entrants then go through the category filter.
    ''' </summary>
    Public Sub extraireclasseaclasser(ByVal colonne As Integer)
        'Extrait les coureurs du groupe de classes sélectionnées
        'pour les mettre dans l'ordre annuaire.
        If selectionClasses(0) = trans("Scratch") Then
            extrairecategorieaclasser(colonne)
            Exit Sub
        End If
        Dim i As Integer
        ' Array.IndexOf returns -1 when no slot is Nothing, which makes this loop run zero times.
        For i = 0 To Array.IndexOf(selectionClasses, Nothing) - 1
            If inscrits(3, colonne) = selectionClasses(i) Then
                extrairecategorieaclasser(colonne)
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Marks the entrant as ranked by writing its own index into column 0 and counting it in
    ''' nombreAClasser, either for all categories or when its category (inscrits row 4) matches a
    ''' selected one; Exit For stops a repeated selection from counting it twice.
    ''' </summary>
    Sub extrairecategorieaclasser(ByVal ligne As Integer)
        'Extrait les coureurs dans l'ordre annuaire
        'pour les mettre dans l'ordre grille

        If categorieAClasser.Contains(trans("ToutesCateg")) Then
            compilManches(ligne, 0) = ligne
            nombreAClasser += 1
            Application.DoEvents()
            Return
        End If
        Dim j As Integer
        '***On compacte ici les coureurs qui doivent aparaitre ds le classement

        For j = 0 To Array.IndexOf(selectionCategories, Nothing) - 1
            If inscrits(4, ligne) = selectionCategories(j) Then
                compilManches(ligne, 0) = ligne
                nombreAClasser += 1
                Application.DoEvents()
                Exit For
            End If
        Next
    End Sub

    Sub general()
        Cursor.Current = Cursors.WaitCursor
        'calcul du nombre de coureurs à classer
        '**************CLASSEMENT GENERAL par manches*****************************

        compterLesNoms()
        compterlesmanches()


        ' ReDim without Preserve zeroes every cell, so column 0 stays 0 for any entrant not marked
        ' below.
        ReDim compilManches(declarations.nbInscrits + 1, 23)

        nombreAClasser = 0
        Dim a, b, c, d, e, f, g, h, i, j, k As Integer
        ' Only entrants whose class is one of the ten classes of group nGroupe are offered to the
        ' filters; row 0 is never marked because the loop starts at 1.
        For e = 1 To nbInscrits
            If inscrits(3, e) = groupeClasses(nGroupe, 0) Or inscrits(3, e) = groupeClasses(nGroupe, 1) Or _
                inscrits(3, e) = groupeClasses(nGroupe, 2) Or inscrits(3, e) = groupeClasses(nGroupe, 3) Or _
                inscrits(3, e) = groupeClasses(nGroupe, 4) Or inscrits(3, e) = groupeClasses(nGroupe, 5) Or _
                inscrits(3, e) = groupeClasses(nGroupe, 6) Or inscrits(3, e) = groupeClasses(nGroupe, 7) Or _
                inscrits(3, e) = groupeClasses(nGroupe, 8) Or inscrits(3, e) = groupeClasses(nGroupe, 9) Then
                extraireclasseaclasser(e)
                Application.DoEvents()
            End If

        Next
        For f = 0 To nombreManches - 1
            nManche = f
            pointage.refaireleclassement()
            Application.DoEvents()
            ' classeManche is read as the race's finish order of inscrits indices up to its first
            ' 0, so position d becomes place d+1.
            For d = 0 To Array.IndexOf(classeManche, 0) - 1
                compilManches(classeManche(d), nManche + 1) = d + 1
            Next
            Application.DoEvents()
            ' Unranked rows get 1000 in every race, which totaliserlespoints turns into 999;
            ' ranked entrants missing from the race get one place past the last ranked one, e.g.
            ' nombreAClasser = 10 gives 11.
            For d = 0 To nbInscrits
                If compilManches(d, 0) = 0 Then
                    'ces valeurs 1000 seront remplacées à l'affichage par non classé
                    compilManches(d, nManche + 1) = 1000
                End If
                If compilManches(d, nManche + 1) = 0 Then
                    compilManches(d, nManche + 1) = nombreAClasser + 1
                End If

            Next
            'classique les premiers sont nuls pas classés as lis 3 3 5 
            If classeManche(0) > 0 Then
                If optRegleChar < 2 Then
                    compilManches(classeManche(0), nManche + 1) = 0
                End If
            End If
        Next
        For d = 0 To nbInscrits
            totaliserlespoints(d)
            Application.DoEvents()
        Next

        ' Bubble sort of rows ascending on total (column 21), moving columns 0 to 21 together so
        ' each row keeps its own places.
        For a = 0 To nbInscrits
            For c = 0 To nbInscrits - a - 1

                If compilManches(c, 21) > compilManches(c + 1, 21) Then

                    For b = 0 To 21
                        g = compilManches(c, b)
                        compilManches(c, b) = compilManches(c + 1, b)
                        compilManches(c + 1, b) = g

                    Next
                    Application.DoEvents()
                End If
            Next
        Next

        For h = 0 To nombreAClasser - 1
            compilManches(h, 22) = h + 1
            Application.DoEvents()
        Next
        nombreManchesACompter = 0

        ' Counted races: all for 1 to 3, one discard for 4 to 7, for 8 to 9 one under rule 2 else
        ' two, and for 10 to 20 two under rule 0, a quarter under rule 1 (12 races keep 9) or
        ' (n+2)\6 under rule 2 (12 keep 10); with 0 races nothing matches and the count stays 0.
        Select Case nombreManches
            Case 1 To 3
                nombreManchesACompter = nombreManches
            Case 4 To 7
                nombreManchesACompter = nombreManches - 1
            Case 8 To 9
                If optRegleChar = 2 Then
                    nombreManchesACompter = nombreManches - 1
                Else

                    nombreManchesACompter = nombreManches - 2
                End If

            Case 10 To 20
                If optRegleChar = 0 Then
                    nombreManchesACompter = nombreManches - 2
                ElseIf optRegleChar = 1 Then
                    nombreManchesACompter = nombreManches - nombreManches \ 4
                Else
                    nombreManchesACompter = nombreManches - (nombreManches + 2) \ 6
                End If


        End Select
        ' Each pass resets ranks to positions and lets departager reorder tied neighbours;
        ' repeating the pass nombreAClasser times lets a row move through a run of several equal
        ' totals.
        For h = 0 To nombreAClasser - 1
            For i = 0 To nombreAClasser - 1
                compilManches(i, 22) = i + 1
                Application.DoEvents()
            Next
            For j = 1 To nombreAClasser - 1

                If compilManches(j, 21) = compilManches(j - 1, 21) Then
                    departager(j - 1)

                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Breaks a tie between rows premier and premier+1: both rows' places are sorted ascending and
    ''' compared from the best up to nombreManchesACompter, and at the first difference the row with
    ''' the worse place goes second (columns 0 to 20 swap, the equal totals need not move). Example:
    ''' places 3,1,5 against 2,2,4 sort to 0,1,3,5 and 0,2,2,4, and 1 &lt; 2 keeps premier ahead.
    ''' </summary>
    Sub departager(ByVal premier As Integer)
        Dim f, d, e, c As Integer
        Dim tableur1(nombreManches) As Integer
        Dim tableur2(nombreManches) As Integer

        ' Only the race columns are read. The last slot of each array stays 0, so after
        ' sorting a 0 sits at index 0, and the comparison starts after it.
        For c = 0 To nombreManches - 1

            tableur1(c) = compilManches(premier, c + 1)
            Application.DoEvents()
            tableur2(c) = compilManches(premier + 1, c + 1)
            Application.DoEvents()
        Next

        Array.Sort(tableur1)
        Application.DoEvents()

        Array.Sort(tableur2)
        Application.DoEvents()

        For c = 1 To nombreManchesACompter

            If tableur1(c) > tableur2(c) Then
                e = premier
                For d = 0 To 20
                    f = compilManches(e, d)
                    compilManches(e, d) = compilManches(e + 1, d)
                    compilManches(e + 1, d) = f
                Next
                Application.DoEvents()
                Exit Sub
            End If
            If tableur1(c) < tableur2(c) Then
                Exit Sub
            End If
        Next
        ' All compared places are equal, so the second row shares the first row's rank in column
        ' 22.
        compilManches(premier + 1, 22) = compilManches(premier, 22)
        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Races are counted as the leading non-empty slots of pointageManche row 0 for group nGroupe,
    ''' at most 20; an empty slot at index 3 gives 3 races.
    ''' </summary>
    Sub compterlesmanches()
        Dim d As Integer
        For d = 0 To 19
            If pointageManche(0, d, nGroupe) = vbNullString Then
                nombreManches = d
                Exit Sub
            End If
        Next
        nombreManches = 20
    End Sub
    ''' <summary>
    ''' Writes compilManches rows 0 to nbInscrits into teste's grid; each row array holds columns 0
    ''' to 21, so the 23rd grid column stays empty.
    ''' </summary>
    Sub montrerCompilManches()
        teste.DataGridView1.Rows.Clear()

        With teste.DataGridView1
            .ColumnCount = 23
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        Dim d, e As Integer
        For e = 0 To nbInscrits

            Dim newrow12(21) As Object
            newrow12(0) = e

            For d = 0 To 21

                newrow12(d) = compilManches(e, d)
            Next
            teste.DataGridView1.Rows.Add(newrow12)
        Next

        teste.DataGridView1.Refresh()
    End Sub
    ''' <summary>
    ''' Total for row k is the sum of its g best race places plus inscrits row 7 (0 when empty).
    ''' Places are scanned upward from 0 to nbInscrits + 1, taking each race holding the current
    ''' value until g are counted. Example: 4 races placed 3,1,5,2 give g = 3 and 1+2+3 = 6.
    ''' </summary>
    Sub totaliserlespoints(ByVal k As Integer)
        Dim nbComptees As Integer
        Dim v As Integer
        Dim f, g, h, w As Integer

        v = 0
        ' Like with an empty pattern matches only the empty string.
        If inscrits(7, k) Like vbNullString Then
            w = 0
        Else
            w = inscrits(7, k)
        End If


        ' Same counted-race table as nombreManchesACompter in general.
        Select Case nombreManches
            Case 1 To 3
                g = nombreManches
            Case 4 To 7
                g = nombreManches - 1
            Case 8 To 9
                If optRegleChar = 2 Then
                    g = nombreManches - 1

                Else
                    g = nombreManches - 2
                End If
            Case 10 To 20
                If optRegleChar = 0 Then
                    g = nombreManches - 2
                ElseIf optRegleChar = 1 Then
                    g = nombreManches - nombreManches \ 4
                Else
                    g = nombreManches - (nombreManches + 2) \ 6
                End If

        End Select

        ' Unranked rows (1000 in race 1) get 999 and skip the sum.
        If compilManches(k, 1) = 1000 Then
            compilManches(k, 21) = 999
            Exit Sub
        End If


        For h = 0 To nbInscrits + 1
            For f = 1 To nombreManches
                If nbComptees < g AndAlso compilManches(k, f) = h Then
                    nbComptees += 1
                    v += h
                End If
            Next
            Application.DoEvents()
        Next
        compilManches(k, 21) = v + w
    End Sub


    ''' <summary>
    ''' Same class filter as extraireclasseaclasser, applied to the entrant stored at position ligne
    ''' of race nManche in group nGroupe.
    ''' </summary>
    Sub Verifclasseaclasser(ByVal ligne As Integer)

        If selectionClasses(0) = trans("Scratch") Then
            verifcategorieaclasser(ligne)
            Exit Sub
        End If
        Dim i As Integer
        For i = 0 To Array.IndexOf(selectionClasses, Nothing) - 1
            If inscrits(3, pointageManche(ligne, nManche, nGroupe)) = selectionClasses(i) Then
                verifcategorieaclasser(ligne)
                Exit Sub
            End If
            Application.DoEvents()
        Next

    End Sub

    ''' <summary>
    ''' Passes that entrant to pointage.classementPermanent when all categories are selected or its
    ''' category matches one; Exit For keeps a match from being passed twice.
    ''' </summary>
    Sub verifcategorieaclasser(ByVal ligne As Integer)
        Dim ft As Integer
        If categorieAClasser.Contains(trans("ToutesCateg")) Then

            ft = pointageManche(ligne, nManche, nGroupe)
            pointage.classementPermanent(ft)
            Application.DoEvents()
            Return
        End If


        Dim j As Integer
        For j = 0 To Array.IndexOf(selectionCategories, Nothing) - 1

            If inscrits(4, pointageManche(ligne, nManche, nGroupe)) = selectionCategories(j) Then
                ft = pointageManche(ligne, nManche, nGroupe)

                pointage.classementPermanent(ft)
                Application.DoEvents()
                Exit For
            End If

            Application.DoEvents()
        Next

    End Sub
End Module
