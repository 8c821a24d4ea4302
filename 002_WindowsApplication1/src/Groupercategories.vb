' Lets the user sort the category names held in column 0 of the shared listCategories array into
' up to five groups (listcatego1 to listcatego5), leaving the ungrouped names in listcatego0. On
' load, captions are translated through trans, RemiseAZero empties every list and reloads
' listcatego0, and remplirlistcatego0 then rebuilds listcatego0 from the names not already in a
' group. The arrow buttons move the selected name between listcatego0 and one group list.
' Continuer closes with DialogResult OK and the cancel button closes with Cancel. Option Compare
' Text makes every string "=" below case-insensitive.
Option Compare Text

Public Class groupercategories
    Dim manchecourue As Boolean

    Private Sub classes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Button1.Text = trans("Annuler")
        Label5.Text = trans("SiSouhaitTirageCat")
        Label1.Text = trans("ParExempleGroupCat")
        Label2.Text = trans("VousPouvezGroupCat")
        Button12.Text = trans("Continuer")
        ToolTip1.SetToolTip(Me.Button12, trans("ValidChoixAffFinirTirage"))
        ToolTip1.ToolTipTitle = trans("TirageSort") & " - " & trans("ChoixCategPartGrou")
        Annuler.Text = trans("RAZ")
        ToolTip1.SetToolTip(Me.Annuler, trans("EffacGrouCategTirage"))
        ToolTip1.SetToolTip(Me.listcatego5, trans("LesCategFenEns"))
        ToolTip1.SetToolTip(Me.listcatego4, trans("LesCategFenEns"))
        ToolTip1.SetToolTip(Me.listcatego3, trans("LesCategFenEns"))
        ToolTip1.SetToolTip(Me.listcatego2, trans("LesCategFenEns"))
        ToolTip1.SetToolTip(Me.listcatego1, trans("LesCategFenEns"))
        ToolTip1.SetToolTip(Me.listcatego0, trans("ListCategCourentSeules"))
        Label4.Text = trans("CatGrouLinDep")
        Label3.Text = trans("CatSeulLinDep")
        Me.Text = trans("TirageSort") & " - " & trans("RegroupCat") & " - WindPointage"
        ' Reset runs first so the group lists are empty. The rebuild that follows then puts every
        ' category back into listcatego0, even when there is only one.
        RemiseAZero()
        remplirlistcatego0()

    End Sub



    ''' <summary>
    ''' Rebuilds listcatego0 with each category that appears in none of the five group lists. A name
    ''' already grouped is skipped, so the same name never sits in two lists at once.
    ''' </summary>
    Private Sub remplirlistcatego0()
        listcatego0.Items.Clear()


        'remplir lines 
        Dim snouvelledys As Boolean

       Dim derniercategorie As Integer = 0
        ' Counts the categories by scanning until the first empty name, stopping after row 249 at
        ' most. For example, if rows 0 to 2 hold names and row 3 is Nothing or "", the count is 3.
        Do
            If listCategories(derniercategorie, 0) = Nothing Then
                Exit Do
            End If
            derniercategorie = derniercategorie + 1
        Loop Until derniercategorie > 249
        For z As Integer = 0 To derniercategorie - 1
            snouvelledys = True
            ' Any match in any group list clears the flag. Exit For only leaves the current list;
            ' the next lists are still checked.
            For Each objLigne As String In listcatego1.Items
                If objLigne = listCategories(z, 0) Then
                    snouvelledys = False
                    Exit For
                End If
            Next
            For Each objLigne As String In listcatego2.Items
                If objLigne = listCategories(z, 0) Then
                    snouvelledys = False
                    Exit For
                End If
            Next
            For Each objLigne As String In listcatego3.Items
                If objLigne = listCategories(z, 0) Then
                    snouvelledys = False
                    Exit For
                End If
            Next
            For Each objLigne As String In listcatego4.Items
                If objLigne = listCategories(z, 0) Then
                    snouvelledys = False
                    Exit For
                End If
            Next
            For Each objLigne As String In listcatego5.Items
                If objLigne = listCategories(z, 0) Then
                    snouvelledys = False
                    Exit For
                End If
            Next
            If snouvelledys = True Then
                listcatego0.Items.Add(listCategories(z, 0))
            End If

        Next


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ajout1.Click
        ' With no selection, CStr gives Nothing, which equals Nothing, so the click does nothing.
        ' The item is added to the group before it is removed, because removing it changes
        ' SelectedItem.
        If CStr(listcatego0.SelectedItem) <> Nothing Then
            listcatego1.Items.Add(listcatego0.SelectedItem)
            listcatego0.Items.Remove(listcatego0.SelectedItem)
        End If
    End Sub

    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If CStr(listcatego0.SelectedItem) <> Nothing Then
            listcatego2.Items.Add(listcatego0.SelectedItem)
            listcatego0.Items.Remove(listcatego0.SelectedItem)
        End If
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If CStr(listcatego0.SelectedItem) <> Nothing Then
            listcatego3.Items.Add(listcatego0.SelectedItem)
            listcatego0.Items.Remove(listcatego0.SelectedItem)
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If CStr(listcatego0.SelectedItem) <> Nothing Then
            listcatego4.Items.Add(listcatego0.SelectedItem)
            listcatego0.Items.Remove(listcatego0.SelectedItem)
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If CStr(listcatego0.SelectedItem) <> Nothing Then
            listcatego5.Items.Add(listcatego0.SelectedItem)
            listcatego0.Items.Remove(listcatego0.SelectedItem)
        End If
    End Sub

    Private Sub retrait1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles retrait1.Click
        ' Moves the selected name from group 1 back to the ungrouped list. It is appended at the
        ' end, so the original order is not kept.
        If CStr(listcatego1.SelectedItem) <> Nothing Then
            listcatego0.Items.Add(listcatego1.SelectedItem)
            listcatego1.Items.Remove(listcatego1.SelectedItem)
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If CStr(listcatego2.SelectedItem) <> Nothing Then
            listcatego0.Items.Add(listcatego2.SelectedItem)
            listcatego2.Items.Remove(listcatego2.SelectedItem)
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If CStr(listcatego3.SelectedItem) <> Nothing Then
            listcatego0.Items.Add(listcatego3.SelectedItem)
            listcatego3.Items.Remove(listcatego3.SelectedItem)
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If CStr(listcatego4.SelectedItem) <> Nothing Then
            listcatego0.Items.Add(listcatego4.SelectedItem)
            listcatego4.Items.Remove(listcatego4.SelectedItem)
        End If
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If CStr(listcatego5.SelectedItem) <> Nothing Then
            listcatego0.Items.Add(listcatego5.SelectedItem)
            listcatego5.Items.Remove(listcatego5.SelectedItem)
        End If
    End Sub

    ''' <summary>
    ''' Empties listcatego1 by removing the first item once per original item. The loop bound is
    ''' read only once, so 3 items give i = 0, 1, 2 and three RemoveAt(0) calls.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'vider list1
        For i As Integer = 0 To listcatego1.Items.Count - 1 Step 1
            listcatego1.Items.RemoveAt(0)
        Next

    End Sub

    ''' <summary>
    ''' Clears all six lists and reloads listcatego0 with every category, in array order. This
    ''' undoes all grouping.
    ''' </summary>
    Public Sub RemiseAZero()
        listcatego0.Items.Clear()
        listcatego1.Items.Clear()
        listcatego2.Items.Clear()
        listcatego3.Items.Clear()
        listcatego4.Items.Clear()
        listcatego5.Items.Clear()
        'calculer le nombre de categories
        Dim premcategorie As Integer = 0

            Do
                If listCategories(premcategorie, 0) = Nothing Then
                    Exit Do
                End If
                premcategorie = premcategorie + 1
            Loop Until premcategorie > 249
        ' listcatego0 is refilled only when at least two categories exist. With a single category,
        ' a reset leaves every list empty.
        If premcategorie > 1 Then
            For b As Integer = 0 To premcategorie - 1 Step 1
                listcatego0.Items.Add(listCategories(b, 0))
            Next
        End If
    End Sub

    ''' <summary>
    ''' The RAZ button resets only through RemiseAZero, without the remplirlistcatego0 step that
    ''' runs at load.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Annuler.Click
        RemiseAZero()
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' Setting DialogResult lets a caller that opened the form with ShowDialog tell validation
        ' apart from cancellation. Close then ends the dialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Cancel is reported even though the group lists keep their current content.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

  
End Class
