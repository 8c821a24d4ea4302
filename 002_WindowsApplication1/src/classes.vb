' Lets the user sort the race classes into classes that run alone and up to five groups that run
' together, stored in the shared groupeClasses array, where a row with only column 0 filled is a
' lone class and a row with column 1 filled is a group. On load, mancheoupas checks whether any
' round has been timed, debut rebuilds the six lists from groupeClasses plus any unplaced class,
' and griserboutons locks the move buttons once a round has been run. The move buttons shift the
' selected class between the lone list and a group list. valider writes the lists back into
' groupeClasses, once when debut runs and again when Continuer is pressed. Option Compare Text
' makes the class-name comparisons in debut ignore case.
Option Compare Text

Public Class classes
    ''' <summary>
    ''' Set by mancheoupas: True as soon as any timing entry exists, in which case the groups are
    ''' shown but cannot be edited.
    ''' </summary>
    Dim manchecourue As Boolean


    Private Sub classes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.ToolTip1.SetToolTip(Me.listclasse0, trans("ListClaCourentSeules"))
        Me.ToolTip1.SetToolTip(Me.listclasse1, trans("ListClaCourentEns"))
        Me.ToolTip1.SetToolTip(Me.listclasse2, trans("ListClaCourentEns"))
        Me.ToolTip1.SetToolTip(Me.listclasse3, trans("ListClaCourentEns"))
        Me.ToolTip1.SetToolTip(Me.listclasse4, trans("ListClaCourentEns"))
        Me.ToolTip1.SetToolTip(Me.listclasse5, trans("ListClaCourentEns"))

        Me.Label3.Text =   trans("ClassCourSeul")
        Me.Label4.Text  =  trans("ClassCourGrou")
        Me.Button11.Text  =    trans("RAZ")
        Me.ToolTip1.SetToolTip(Me.Button11,  trans("EffacGrouClassSepar"))

        Me.Button12.Text  =    trans("Continuer")
        Me.ToolTip1.SetToolTip(Me.Button12,  trans("EnrRepartClass"))

        Me.Text =  trans("LesClasses") + " - WindPointage"

        ' mancheoupas must run before debut, because debut calls griserboutons, which reads
        ' manchecourue to lock or unlock the buttons.
        mancheoupas()
        If manchecourue = True Then
            Me.Label1.Text  =   trans("UneManCourueImposs")
        Else
            Me.Label1.Text = ""
        End If

        debut()


    End Sub


    ''' <summary>
    ''' Scans pointagemanche at first index 0 over twenty values of the second index and ten of the
    ''' third, setting manchecourue and leaving at the first entry that is not Nothing; if none is
    ''' found it stays False.
    ''' </summary>
    Sub mancheoupas()
        manchecourue = False
        Dim man As Integer

        For i = 0 To 9
            For man = 0 To 19
                If pointagemanche(0, man, i) <> Nothing Then
                    manchecourue = True : Exit Sub
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Refills all six lists from groupeClasses, then adds to listclasse0 every class in
    ''' listClasses that appears nowhere in the first ten rows and columns, so newly entered classes
    ''' start out running alone.
    ''' </summary>
    Sub debut()

        ListClasse0.Items.Clear()
        ListClasse1.Items.Clear()
        ListClasse2.Items.Clear()
        ListClasse3.Items.Clear()
        ListClasse4.Items.Clear()
        ListClasse5.Items.Clear()


        ' A row holding a single class, rows 5 to 9 included, goes to listclasse0 in row order, so
        ' valider writes the rows back in the same order.
        For C = 0 To 9
            If groupeClasses(C, 0) <> Nothing And groupeClasses(C, 1) = Nothing Then ListClasse0.Items.Add(groupeClasses(C, 0))
        Next
        ' Rows 0 to 4 holding a group map to listclasse1 to listclasse5, reading columns 0 to 9.
        For C = 0 To 9

            If groupeClasses(0, 1) <> Nothing And groupeClasses(0, C) <> Nothing Then ListClasse1.Items.Add(groupeClasses(0, C))
            If groupeClasses(1, 1) <> Nothing And groupeClasses(1, C) <> Nothing Then ListClasse2.Items.Add(groupeClasses(1, C))
            If groupeClasses(2, 1) <> Nothing And groupeClasses(2, C) <> Nothing Then ListClasse3.Items.Add(groupeClasses(2, C))
            If groupeClasses(3, 1) <> Nothing And groupeClasses(3, C) <> Nothing Then ListClasse4.Items.Add(groupeClasses(3, C))
            If groupeClasses(4, 1) <> Nothing And groupeClasses(4, C) <> Nothing Then ListClasse5.Items.Add(groupeClasses(4, C))

        Next

        ' recenserLesClasses is called before the loop because the loop reads nombreClasses and
        ' listClasses.
        Inscriptions.recenserLesClasses()
        Dim Cr As Integer

        For c = 0 To nombreClasses - 1
            Dim r As Integer = 0
            ' Exit Do leaves r at the matching row; if no row matches, the loop ends with r = 10.
            ' For example, a class found in row 2 stops with r = 2 and is skipped, while an
            ' unplaced class reaches r = 10 and is listed as running alone.
            Do
                For cr = 0 To 9
                    If listClasses(c) = groupeClasses(r, cr) Then Exit Do
                Next
              
                r = r + 1
            Loop Until r > 9

            If r = 10 Then ListClasse0.Items.Add(listClasses(c))
        Next

        griserboutons()

        ' This rewrites groupeClasses before the user presses Continuer.
        valider()

    End Sub

    ''' <summary>
    ''' When a round has been timed, greys out and disables the ten move buttons and RAZ so the
    ''' grouping can no longer change; the second block makes the move buttons black and enabled
    ''' again when no round has been timed.
    ''' </summary>
    Sub griserboutons()
        If manchecourue = True Then
            Me.Label1.Text  = trans("UneManCourueImposs")
            Me.ajout1.ForeColor = Color.Gray
            Me.Button2.ForeColor = Color.Gray
            Me.Button3.ForeColor = Color.Gray
            Me.Button4.ForeColor = Color.Gray
            Me.Button5.ForeColor = Color.Gray
            Me.retrait1.ForeColor = Color.Gray
            Me.Button7.ForeColor = Color.Gray
            Me.Button8.ForeColor = Color.Gray
            Me.Button9.ForeColor = Color.Gray
            Me.Button10.ForeColor = Color.Gray
            Me.Button11.ForeColor = Color.Gray
            Me.ajout1.Enabled = False
            Me.Button2.Enabled = False
            Me.Button3.Enabled = False
            Me.Button4.Enabled = False
            Me.Button5.Enabled = False
            Me.retrait1.Enabled = False
            Me.Button7.Enabled = False
            Me.Button8.Enabled = False
            Me.Button9.Enabled = False
            Me.Button10.Enabled = False
            Me.Button11.Enabled = False

        End If

        If manchecourue = False Then
            Me.Label1.Text  = ""
            Me.ajout1.ForeColor = Color.Black
            Me.Button2.ForeColor = Color.Black
            Me.Button3.ForeColor = Color.Black
            Me.Button4.ForeColor = Color.Black
            Me.Button5.ForeColor = Color.Black
            Me.retrait1.ForeColor = Color.Black
            Me.Button7.ForeColor = Color.Black
            Me.Button8.ForeColor = Color.Black
            Me.Button9.ForeColor = Color.Black
            Me.Button10.ForeColor = Color.Black
            Me.ajout1.Enabled = True
            Me.Button2.Enabled = True
            Me.Button3.Enabled = True
            Me.Button4.Enabled = True
            Me.Button5.Enabled = True
            Me.retrait1.Enabled = True
            Me.Button7.Enabled = True
            Me.Button8.Enabled = True
            Me.Button9.Enabled = True
            Me.Button10.Enabled = True
        End If

    End Sub


    ''' <summary>
    ''' Each move button adds the selected class to its target list before removing it from the
    ''' source, because removing first would clear SelectedItem and nothing would be added. ajout1
    ''' targets listclasse1; with no selection nothing happens.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ajout1.Click

        If listclasse0.SelectedItem <> Nothing Then
            listclasse1.Items.Add(listclasse0.SelectedItem)
            listclasse0.Items.Remove(listclasse0.SelectedItem)
        End If

    End Sub

    ''' <summary>
    ''' Button3 moves to listclasse2 while Button2 moves to listclasse3, so button numbers do not
    ''' follow list order.
    ''' </summary>
    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If listclasse0.SelectedItem <> Nothing Then
            listclasse2.Items.Add(listclasse0.SelectedItem)
            listclasse0.Items.Remove(listclasse0.SelectedItem)
        End If
    End Sub

  
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If listclasse0.SelectedItem <> Nothing Then
            listclasse3.Items.Add(listclasse0.SelectedItem)
            listclasse0.Items.Remove(listclasse0.SelectedItem)
        End If


    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If listclasse0.SelectedItem <> Nothing Then
            listclasse4.Items.Add(listclasse0.SelectedItem)
            listclasse0.Items.Remove(listclasse0.SelectedItem)
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If listclasse0.SelectedItem <> Nothing Then
            listclasse5.Items.Add(listclasse0.SelectedItem)
            listclasse0.Items.Remove(listclasse0.SelectedItem)
        End If
    End Sub


    ''' <summary>
    ''' The removal buttons send the selected class back to the lone list: retrait1 from
    ''' listclasse1, Button8 from listclasse2, Button7 from listclasse3, Button9 from listclasse4
    ''' and Button10 from listclasse5.
    ''' </summary>
    Private Sub retrait1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles retrait1.Click
        If listclasse1.SelectedItem <> Nothing Then
            listclasse0.Items.Add(listclasse1.SelectedItem)
            listclasse1.Items.Remove(listclasse1.SelectedItem)
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If listclasse2.SelectedItem <> Nothing Then
            listclasse0.Items.Add(listclasse2.SelectedItem)
            listclasse2.Items.Remove(listclasse2.SelectedItem)
        End If
    End Sub


    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If listclasse3.SelectedItem <> Nothing Then
            listclasse0.Items.Add(listclasse3.SelectedItem)
            listclasse3.Items.Remove(listclasse3.SelectedItem)
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If listclasse4.SelectedItem <> Nothing Then
            listclasse0.Items.Add(listclasse4.SelectedItem)
            listclasse4.Items.Remove(listclasse4.SelectedItem)
        End If
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If listclasse5.SelectedItem <> Nothing Then
            listclasse0.Items.Add(listclasse5.SelectedItem)
            listclasse5.Items.Remove(listclasse5.SelectedItem)
        End If

    End Sub

    Private Sub Lstdispo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listclasse0.Click
        Dim w As Integer

        w = listclasse0.SelectedIndex

    End Sub

    Private Sub Lstexport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listclasse1.Click

        Dim w As Integer

        w = listclasse1.SelectedIndex

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        For i = 0 To ListClasse1.Items.Count - 1
            ListClasse1.Items.RemoveAt(0)
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds groupeClasses from the lists in four steps: clear it, return any one-member group
    ''' to the lone list, write each group of two or more into rows 0 to 4 by list, then close the
    ''' gaps and append the lone classes one per row.
    ''' </summary>
    Sub valider()
        For i = 0 To 9
            For j = 0 To 9
                groupeClasses(i, j) = Nothing
            Next
        Next

        ' A group of one is not kept as a group; its class moves to listclasse0 and is stored
        ' later as a lone row.
        If listclasse1.Items.Count = 1 Then
            listclasse0.Items.Add(listclasse1.Items.Item(0))
            listclasse1.Items.Remove(listclasse1.Items.Item(0))
        End If
        If listclasse2.Items.Count = 1 Then
            listclasse0.Items.Add(listclasse2.Items.Item(0))
            listclasse2.Items.Remove(listclasse2.Items.Item(0))
        End If
        If listclasse3.Items.Count = 1 Then
            listclasse0.Items.Add(listclasse3.Items.Item(0))
            listclasse3.Items.Remove(listclasse3.Items.Item(0))
        End If
        If listclasse4.Items.Count = 1 Then
            listclasse0.Items.Add(listclasse4.Items.Item(0))
            listclasse4.Items.Remove(listclasse4.Items.Item(0))
        End If
        If listclasse5.Items.Count = 1 Then
            listclasse0.Items.Add(listclasse5.Items.Item(0))
            listclasse5.Items.Remove(listclasse5.Items.Item(0))
        End If

        Dim f As Integer


        ' Group members fill the row from column 0 in list order, so column 1 is filled only when
        ' the row is a real group, which is how debut tells groups from lone classes.
        If listclasse1.Items.Count > 1 Then
            For w = 0 To listclasse1.Items.Count - 1
                groupeClasses(0, w) = listclasse1.Items.Item(w)
            Next
        End If

        If ListClasse2.Items.Count > 1 Then
            For w = 0 To ListClasse2.Items.Count - 1
                groupeClasses(1, w) = ListClasse2.Items.Item(w)
            Next
        End If

        If ListClasse3.Items.Count > 1 Then
            For w = 0 To ListClasse3.Items.Count - 1
                groupeClasses(2, w) = ListClasse3.Items.Item(w)
            Next
        End If

        If ListClasse4.Items.Count > 1 Then
            For w = 0 To ListClasse4.Items.Count - 1
                groupeClasses(3, w) = ListClasse4.Items.Item(w)
            Next
        End If

        If ListClasse5.Items.Count > 1 Then
            For w = 0 To ListClasse5.Items.Count - 1
                groupeClasses(4, w) = ListClasse5.Items.Item(w)
            Next
        End If

        ' Each pass copies row i+1 into an empty row i and clears it, so within one pass every
        ' later row moves up by one; i+1 reaches row 10. Four passes close the largest possible
        ' gap: with only listclasse5 grouped, its row starts at 4 and lands at row 0 after the
        ' fourth pass.
        For f = 0 To 3
            For i = 0 To 9

                If groupeClasses(i, 0) = Nothing Then
                    For q = 0 To 9
                        groupeClasses(i, q) = groupeClasses(i + 1, q)
                        groupeClasses(i + 1, q) = Nothing
                    Next

                    ' Lets the form process pending window messages between row shifts.
                    Application.DoEvents()

                End If

            Next
        Next

        Dim s As Integer

        ' s ends on the first empty row, or 10 when rows 0 to 9 are all used, because the For loop
        ' leaves its counter one past the end.
        For s = 0 To 9
            If groupeClasses(s, 0) = Nothing Then Exit For

        Next

        ' Lone classes go one per row from s in listclasse0 order; any left over once s passes the
        ' array's first upper bound are not stored.
        For w = 0 To listclasse0.Items.Count - 1
            If s > groupeClasses.GetUpperBound(0) Then Exit For
            groupeClasses(s, 0) = listclasse0.Items.Item(w)
            s = s + 1
        Next


    End Sub


    ''' <summary>
    ''' RAZ replaces groupeClasses with a new empty 11 by 11 array, so debut finds no placed class
    ''' and lists every class from listClasses as running alone.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        ReDim groupeClasses(10, 10)

        debut()

    End Sub


    ''' <summary>
    ''' Continuer stores the current lists through valider before closing; closing the form any
    ''' other way keeps only what debut stored on load.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        valider()

        Me.Close()
    End Sub


End Class
