Option Compare Text
Imports System.Windows.Forms
Imports System.Drawing
Public Class suppression
    ''' <summary>
    ''' One button per race slot; index k deletes race k (0-based), while its caption shows k + 1.
    ''' </summary>
    Public BoutonManche(19) As Button

    ''' <summary>
    ''' The buttons are removed and disposed on each close, and Load creates a new set every time
    ''' the form opens.
    ''' </summary>
    Private Sub suppression_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim k As Integer
        For k = 0 To 19
            GroupBoxManchesSuppr.Controls.Remove(BoutonManche(k))
            BoutonManche(k).Dispose()
        Next
    End Sub

    Private Sub suppression_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim k As Integer
        For k = 0 To 19
            BoutonManche(k) = New Button
            BoutonManche(k).AutoSize = True
            ' Two columns of ten buttons: k \ 10 chooses the column and k mod 10 the row, 32 px
            ' apart; k = 13 gives x = 108 and y = 16 + 3 * 32 = 112.
            BoutonManche(k).Location = New Point(8 + (k \ 10) * 100, 16 + (k - (k \ 10) * 10) * 32)
            BoutonManche(k).TabStop = True
            BoutonManche(k).Text = trans("manche") & " " & k + 1

            ToolTip1.SetToolTip(BoutonManche(k), trans("SpprManN") & " " & k + 1)
            BoutonManche(k).UseVisualStyleBackColor = True
            GroupBoxManchesSuppr.Controls.Add(BoutonManche(k))
            ' All twenty buttons share one handler, which finds the pressed button by focus.
            AddHandler BoutonManche(k).Click, AddressOf BoutonsManches_Click
        Next

        Label1.Text = trans("Classe(s):")
        Label3.Text = trans("ManASuppr")
        Label4.Text = trans("SupprUneMan")
        Button1.Text = trans("Continuer")
        ToolTip1.SetToolTip(Button1, trans("RetourMenuPrin"))

        Me.Text = trans("SupprManches") & " - WindPointage"
        categorieAClasser = trans("ToutesCateg")
        selectionClasses(0) = trans("Scratch")

        general()
        ' Shows the ten class names of the current group nGroupe separated by two spaces; empty
        ' slots still add their separators.
        Label2.Text = groupeClasses(nGroupe, 0) & "  " & groupeClasses(nGroupe, 1) & "  " & groupeClasses(nGroupe, 2) & "  " & groupeClasses(nGroupe, 3) & "  " & groupeClasses(nGroupe, 4) & "  " & groupeClasses(nGroupe, 5) & "  " & groupeClasses(nGroupe, 6) & "  " & groupeClasses(nGroupe, 7) & "  " & groupeClasses(nGroupe, 8) & "  " & groupeClasses(nGroupe, 9)
        DataGridView1.Visible = True
        affichagePourSuppression(0)
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from compilManches; colonnerouge is a grid column index (race index + 4),
    ''' and 0 means no highlight because column 0 holds the record number.
    ''' </summary>
    Public Sub affichagePourSuppression(colonnerouge As Integer)

        compterlesmanches()
        DataGridView1.Rows.Clear() 'efface la contenu du grid
        DataGridView1.Columns.Clear()

        With DataGridView1
            ' Layout: columns 0–3 hold identity, 4–23 the twenty races, and 24 the total.
            .ColumnCount = 25 'cette valeur doit être relue pour avoir plus ou moins de manches
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            .Columns(0).Name = trans("NumEnr")
            .Columns(0).Width = 42
            .Columns(0).DefaultCellStyle.BackColor = Color.AliceBlue

            .Columns(1).Name = trans("Num")
            .Columns(1).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(1).Width = 50
            .Columns(1).DefaultCellStyle.BackColor = Color.AliceBlue

            .Columns(2).Name = trans("Prenom")
            .Columns(2).Width = 80
            .Columns(2).DefaultCellStyle.BackColor = Color.AliceBlue

            .Columns(3).Name = trans("Nom")
            .Columns(3).Width = 120
            .Columns(3).DefaultCellStyle.BackColor = Color.AliceBlue

            For i = 0 To 19
                .Columns(i + 4).Name = trans("M") & Format(i + 1, "###")
                .Columns(i + 4).Width = 32
            Next

            .Columns(24).Name = trans("Total")
            .Columns(24).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(24).Width = 50
            .Columns(24).DefaultCellStyle.BackColor = Color.AliceBlue
        End With

        If colonnerouge <> 0 Then
            DataGridView1.Columns(colonnerouge).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            DataGridView1.Columns(colonnerouge).DefaultCellStyle.BackColor = Color.Beige
            DataGridView1.Columns(colonnerouge).DefaultCellStyle.ForeColor = Color.Red
        End If
        ' Hides the unused race columns; with nombreManches = 5, columns 9 to 23 are hidden, and
        ' with 20 races the loop does not run.
        For i = nombreManches + 4 To 23
            DataGridView1.Columns(i).Visible = False
        Next

        For l = 0 To nombreAClasser - 1
            Dim rowValue(26) As Object
            ' compilManches row layout: column 0 indexes inscrits, columns 1–20 hold race results,
            ' 21 the total and 22 the record number; inscrits rows 5, 2 and 1 supply the number,
            ' first name and last name.
            rowValue(0) = compilManches(l, 22)
            rowValue(1) = inscrits(5, compilManches(l, 0))
            rowValue(2) = inscrits(2, compilManches(l, 0))
            rowValue(3) = inscrits(1, compilManches(l, 0))
            For i = 1 To 20
                rowValue(i + 3) = compilManches(l, i)
            Next
            rowValue(24) = compilManches(l, 21)
            DataGridView1.Rows.Add(rowValue)
            Application.DoEvents()
        Next
        gestionDesBoutons()
    End Sub

    Public Sub supprimerManche(ByVal mancheasupprimer As Integer)

        compterlesmanches()

        ' mancheasupprimer is 0-based; with 3 races, asking for index 3 (race 4) gives 3 < 4, so
        ' only the message is shown.
        If nombreManches < mancheasupprimer + 1 Then
            MsgBox(trans("IlNYAQue") & " " & nombreManches & " " & trans("manches") & trans("!"), MsgBoxStyle.Information)
            Exit Sub
        End If
        ' The targeted race column is highlighted before the two confirmations, and cancelling
        ' either one redraws the grid without the highlight.
        affichagePourSuppression(mancheasupprimer + 4)
        beepBeep()
        Dim reponse3 As Integer = MsgBox(trans("LaManN") & " " & mancheasupprimer + 1 & " " & trans("vaEtreSuppre"), MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.Critical, "WindPointage")
        If reponse3 = MsgBoxResult.Cancel Then
            affichagePourSuppression(0)
            Exit Sub
        End If
        beepBeep()
        Dim repmanche3 As Integer = MsgBox(trans("EtesVousSurSupprMan") & " " & mancheasupprimer + 1, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "WindPointage")

        If repmanche3 = MsgBoxResult.No Then
            affichagePourSuppression(0)
            Exit Sub
        End If

        Dim nMancheSup As Integer = mancheasupprimer
        Dim k As Integer
        ' Shifts every later race down one slot for all 4000 passages of the current class;
        ' deleting index 2 moves slot 3 into 2, and so on up to slot 19 into 18.
        For l = nMancheSup To 18
            For k = 0 To 3999
                pointageManche(k, l, nGroupe) = pointageManche(k, l + 1, nGroupe)
            Next
        Next
        ' The last slot is cleared so the final race is not left duplicated after the shift.
        For k = 0 To 3999
            pointageManche(k, 19, nGroupe) = Nothing
        Next
        compteTours = New Integer(250, 19) {} 'semblerait qu'il vaille mieux tout remettre à 0; ensuite on le recalcule par classement
        categorieAClasser = trans("ToutesCateg")
        compterlesmanches()
        gestionDesBoutons()
        ' When the class has no race left, the window closes instead of showing an empty grid.
        If nombreManches = 0 Then
            DataGridView1.Visible = False
            MsgBox(trans("PlusDeManLaCla") & " " & listeClasses(nGroupe) & trans("!"), MsgBoxStyle.Information)
            LogEnRetrait(trans("PlusDeManLaCla") & " " & listeClasses(nGroupe) & trans("!"))
            Me.Close()
            Exit Sub
        End If
        general()
        affichagePourSuppression(0)
        Beep()
        MsgBox(trans("LaManN") & " " & mancheasupprimer + 1 & " " & trans("aEteSuppr") & ". " & trans("LesManSuiChangeNum"), MsgBoxStyle.Information, "WindPointage")
        LogMessages(Now & " " & trans("LaManN") & " " & mancheasupprimer + 1 & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("aEteSuppr") & ". " & trans("LesManSuiChangeNum"))
    End Sub

    Public Sub gestionDesBoutons()
        compterlesmanches()
        ' The buttons are made in Load; the sheet of 100 deletes a race without showing this window.
        If BoutonManche(0) Is Nothing Then Exit Sub
        ' Shows exactly one button per existing race; for example, 5 races leave buttons 0–4
        ' visible and 5–19 hidden.
        For k = 0 To nombreManches - 1
            BoutonManche(k).Visible = True
        Next
        For k = nombreManches To 19
            BoutonManche(k).Visible = False
        Next
    End Sub

    Private Sub BoutonsManches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The button is identified as the one holding focus, not through sender, and only the
        ' first focused button triggers a deletion.
        For k = 0 To 19
            If BoutonManche(k).Focused = True Then
                supprimerManche(k)
                Exit Sub
            End If
        Next
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
