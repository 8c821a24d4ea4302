' Runs a dialog that loads the classes of group nGroupe into listgroupeclassdepart0 and lets the
' user move each one into one of five group lists, listgroupeclassdepart1 to
' listgroupeclassdepart5, or back again. Every move removes the selected entry from one list and
' adds it to another, so moves never copy an entry. RemiseAZero rebuilds the starting state from
' groupeClasses and NombreClassesDuGroupe, both on load and from the reset button. Continuing
' closes the form with DialogResult.OK and cancelling with DialogResult.Cancel. Option Compare
' Text makes the file's string comparisons ignore case.
Option Compare Text

Public Class groupertirageclasses
    Dim manchecourue As Boolean


    Private Sub classes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' relation ToolTip-bouton
        ToolTip1.SetToolTip(listgroupeclassdepart0, trans("ListClaCourentSeules"))
        ToolTip1.SetToolTip(listgroupeclassdepart1, trans("ListClaCourentEns"))
        ToolTip1.SetToolTip(listgroupeclassdepart2, trans("ListClaCourentEns"))
        ToolTip1.SetToolTip(listgroupeclassdepart3, trans("ListClaCourentEns"))
        ToolTip1.SetToolTip(listgroupeclassdepart4, trans("ListClaCourentEns"))
        ToolTip1.SetToolTip(listgroupeclassdepart5, trans("ListClaCourentEns"))
        Label3.Text = trans("ClassSeulLinDep")
        Label4.Text = trans("ClassGrouLinDep")

        Annuler.Text = trans("RAZ")
        ToolTip1.SetToolTip(Annuler, trans("EffacGrouClassTirage"))
        Button12.Text = trans("Continuer")
        ToolTip1.SetToolTip(Button12, trans("ValidChoixAffFinirTirage"))
        ToolTip1.ToolTipTitle = trans("TirageSort") + " - " + trans("ChoixClassParGrou")
        Label1.Text = trans("ParExempleGroupCla")
        Label5.Text = trans("SiSouhaitTirageCla")
        Button1.Text = trans("Annuler")
        Label6.Text = trans("ParmiClaEnsDefLinDep")
        Me.Text = trans("TirageSort") + " - " + trans("RegroupCla") + " - WindPointage "

        ' RemiseAZero already fills list 0. The next call clears that list before adding, so the
        ' entries are replaced rather than doubled.
        RemiseAZero()
        remplirlistgroupeclassdepart0()
    End Sub

    Private Sub remplirlistgroupeclassdepart0()
        listgroupeclassdepart0.Items.Clear()
        Dim i As Integer
        ' The loop reads indices 0 to count minus one of row nGroupe. For example, a count of 3
        ' adds entries 0, 1 and 2. A count of 0 gives a range of 0 to -1, so the loop does not run
        ' and the list stays empty.
        For i = 0 To NombreClassesDuGroupe(nGroupe) - 1
            listgroupeclassdepart0.Items.Add(groupeClasses(nGroupe, i))
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ajout1.Click
        ' With no selection, SelectedItem is Nothing and the test fails, so nothing moves. The
        ' item is added to the target before it is removed, because removing it first would clear
        ' the selection and leave nothing to add.
        If CStr(listgroupeclassdepart0.SelectedItem) <> vbNullString Then
            listgroupeclassdepart1.Items.Add(listgroupeclassdepart0.SelectedItem)
            listgroupeclassdepart0.Items.Remove(listgroupeclassdepart0.SelectedItem)
        End If
    End Sub

    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If CStr(listgroupeclassdepart0.SelectedItem) <> vbNullString Then
            ' Same move as ajout1, but into group list 2. Buttons 2, 4 and 5 do the same for lists
            ' 3, 4 and 5.
            listgroupeclassdepart2.Items.Add(listgroupeclassdepart0.SelectedItem)
            listgroupeclassdepart0.Items.Remove(listgroupeclassdepart0.SelectedItem)
        End If
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If CStr(listgroupeclassdepart0.SelectedItem) <> vbNullString Then
            listgroupeclassdepart3.Items.Add(listgroupeclassdepart0.SelectedItem)
            listgroupeclassdepart0.Items.Remove(listgroupeclassdepart0.SelectedItem)
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If CStr(listgroupeclassdepart0.SelectedItem) <> vbNullString Then
            listgroupeclassdepart4.Items.Add(listgroupeclassdepart0.SelectedItem)
            listgroupeclassdepart0.Items.Remove(listgroupeclassdepart0.SelectedItem)
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If CStr(listgroupeclassdepart0.SelectedItem) <> vbNullString Then
            listgroupeclassdepart5.Items.Add(listgroupeclassdepart0.SelectedItem)
            listgroupeclassdepart0.Items.Remove(listgroupeclassdepart0.SelectedItem)
        End If
    End Sub

    Private Sub retrait1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles retrait1.Click
        ' Moves an entry back from a group list. Items.Add appends it at the end of list 0, so it
        ' does not return to its first position. Buttons 8, 7, 9 and 10 do the same for lists 2 to
        ' 5.
        If CStr(listgroupeclassdepart1.SelectedItem) <> vbNullString Then
            listgroupeclassdepart0.Items.Add(listgroupeclassdepart1.SelectedItem)
            listgroupeclassdepart1.Items.Remove(listgroupeclassdepart1.SelectedItem)
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If CStr(listgroupeclassdepart2.SelectedItem) <> vbNullString Then
            listgroupeclassdepart0.Items.Add(listgroupeclassdepart2.SelectedItem)
            listgroupeclassdepart2.Items.Remove(listgroupeclassdepart2.SelectedItem)
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If CStr(listgroupeclassdepart3.SelectedItem) <> vbNullString Then
            listgroupeclassdepart0.Items.Add(listgroupeclassdepart3.SelectedItem)
            listgroupeclassdepart3.Items.Remove(listgroupeclassdepart3.SelectedItem)
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If CStr(listgroupeclassdepart4.SelectedItem) <> vbNullString Then
            listgroupeclassdepart0.Items.Add(listgroupeclassdepart4.SelectedItem)
            listgroupeclassdepart4.Items.Remove(listgroupeclassdepart4.SelectedItem)
        End If
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If CStr(listgroupeclassdepart5.SelectedItem) <> vbNullString Then
            listgroupeclassdepart0.Items.Add(listgroupeclassdepart5.SelectedItem)
            listgroupeclassdepart5.Items.Remove(listgroupeclassdepart5.SelectedItem)
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer
        For i = 0 To listgroupeclassdepart1.Items.Count - 1
            listgroupeclassdepart1.Items.RemoveAt(0)
        Next
    End Sub

    Public Sub RemiseAZero()
        ' All six lists are cleared before list 0 is refilled. Without this, classes already moved
        ' into groups would stay there and also reappear in list 0.
        listgroupeclassdepart0.Items.Clear()
        listgroupeclassdepart1.Items.Clear()
        listgroupeclassdepart2.Items.Clear()
        listgroupeclassdepart3.Items.Clear()
        listgroupeclassdepart4.Items.Clear()
        listgroupeclassdepart5.Items.Clear()


        Dim i As Integer
        For i = 0 To NombreClassesDuGroupe(nGroupe) - 1

            listgroupeclassdepart0.Items.Add(groupeClasses(nGroupe, i))
        Next

    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Annuler.Click
        RemiseAZero()
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' Setting DialogResult before Close lets the caller that opened the dialog tell whether it
        ' was confirmed. The group lists are left as the user arranged them.
        Me.DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Cancel leaves the lists as they were but reports DialogResult.Cancel to the caller.
        Me.DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
