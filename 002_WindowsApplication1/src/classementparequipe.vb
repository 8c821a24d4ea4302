' Builds the team standings from the overall standings in compilManches, so general must have run
' first. recenserlesclubs lists the distinct clubs (inscrits row 6) of the ranked entrants into
' listeclubs and counts them in nombreclubs. remplircompilclubs then scores each club in
' compilclubs, one row per club with column 0 its position, column 1 its index in listeclubs and
' column 2 its points, and sorts the rows by points. Option Compare Text makes the = and <> club
' name comparisons case-insensitive.
Option Compare Text
Module classementparequipe
    Public nombreclubs As Integer
    Dim triclubs(declarations.nombreAClasser) As String
    ''' <summary>
    ''' Fixed at 251 rows, which bounds how many clubs can be scored.
    ''' </summary>
    Public compilclubs(250, 3) As Integer
    Public listeclubs(declarations.nombreAClasser) As String
    Sub recenserlesclubs()
        'va chercher les différents clubs et les range ds un tableau
        Dim i As Integer
        ' One spare slot past nombreAClasser is left unfilled.
        ReDim triclubs(declarations.nombreAClasser)
        ReDim listeclubs(declarations.nombreAClasser)

        ' Clubs are read in ranking order through column 0 of compilManches.
        For i = 0 To nombreAClasser - 1
            triclubs(i) = inscrits(6, compilManches(i, 0))
            Application.DoEvents()

        Next
        ' The spare slot stays Nothing; sorting then reversing gives descending names and moves
        ' that Nothing past the range read below.
        Array.Sort(triclubs)
        Application.DoEvents()
        Array.Reverse(triclubs)
        Application.DoEvents()
        listeclubs(0) = triclubs(0)
        nombreclubs = 0
        ' Duplicates sit next to each other after sorting, so each new value opens the next
        ' listeclubs slot; nombreclubs is the last club's index until the +1 below turns it into a
        ' count.
        For i = 0 To nombreAClasser - 1
            If triclubs(i) <> listeclubs(nombreclubs) Then
                listeclubs(nombreclubs + 1) = triclubs(i)
                nombreclubs += 1
            End If
            Application.DoEvents()
        Next
        nombreclubs += 1 'pour compter le dernier aussi
    End Sub
    'permet de compiler les points par clubs

    Sub remplircompilclubs()
        Dim a, b, c, d, i As Integer

        For i = 0 To 250
            compilclubs(i, 0) = 0
            compilclubs(i, 1) = 0
            compilclubs(i, 2) = 0
            Application.DoEvents()
        Next
        ' An empty first row means nobody is ranked, so no club is scored.
        If compilManches(0, 0) = 0 Then
            nombreclubs = 0
        End If

        ' Rows are walked in ranking order, so the three members summed are the club's best three
        ' totals.
        For a = 0 To nombreclubs - 1
            b = 0
            For c = 0 To nombreAClasser - 1
                If inscrits(6, compilManches(c, 0)) = listeclubs(a) Then
                    compilclubs(a, 1) = a
                    Application.DoEvents()
                    compilclubs(a, 2) = compilclubs(a, 2) + compilManches(c, 21)
                    b += 1
                    If b = 3 Then Exit For
                End If
                Application.DoEvents()
            Next
            ' Each missing member scores one place past the last ranked (nombreAClasser + 1) in
            ' every counted race; with 5 races keeping 4 and 10 ranked, a club of two adds 1 × 4 ×
            ' 11 = 44.
            If b < 3 Then
                Select Case nombreManches
                    Case 1 To 3
                        compilclubs(a, 2) = compilclubs(a, 2) + (3 - b) * nombreManches * (nombreAClasser + 1)
                    Case 4 To 7
                        compilclubs(a, 2) = compilclubs(a, 2) + (3 - b) * (nombreManches - 1) * (nombreAClasser + 1)
                    Case 8 To 9
                        If optRegleChar = 2 Then
                            compilclubs(a, 2) = compilclubs(a, 2) + (3 - b) * (nombreManches - 1) * (nombreAClasser + 1)
                        Else
                            compilclubs(a, 2) = compilclubs(a, 2) + (3 - b) * (nombreManches - 2) * (nombreAClasser + 1)
                        End If

                    Case 10 To 20
                        If optRegleChar = 0 Then
                            compilclubs(a, 2) = compilclubs(a, 2) + (3 - b) * (nombreManches - 2) * (nombreAClasser + 1)
                        ElseIf optRegleChar = 1 Then
                            compilclubs(a, 2) = compilclubs(a, 2) + (3 - b) * (nombreManches - nombreManches \ 4) * (nombreAClasser + 1)
                        Else
                            compilclubs(a, 2) = compilclubs(a, 2) + (3 - b) * (nombreManches - (nombreManches + 2) \ 6) * (nombreAClasser + 1)
                        End If



                End Select
            End If


            Application.DoEvents()
        Next


        ' Bubble sort ascending on points, moving columns 0 to 2 together.
        For a = 0 To nombreclubs - 1
            For b = 0 To nombreclubs - a - 1

                If compilclubs(b, 2) > compilclubs(b + 1, 2) Then

                    d = compilclubs(b, 0)
                    compilclubs(b, 0) = compilclubs(b + 1, 0)
                    compilclubs(b + 1, 0) = d
                    d = compilclubs(b, 1)
                    compilclubs(b, 1) = compilclubs(b + 1, 1)
                    compilclubs(b + 1, 1) = d
                    d = compilclubs(b, 2)
                    compilclubs(b, 2) = compilclubs(b + 1, 2)
                    compilclubs(b + 1, 2) = d
                    Application.DoEvents()
                End If
            Next
        Next

        ' Column 0 gets the position counted from 0; a club tied on points with the row above
        ' takes that row's position.
        For a = 0 To nombreclubs
            compilclubs(a, 0) = a
        Next
        For a = 1 To nombreclubs

            If compilclubs(a, 2) = compilclubs(a - 1, 2) Then
                compilclubs(a, 0) = compilclubs(a - 1, 0)
            End If

        Next
    End Sub
End Module
