''' <summary>
''' The characters typed in the scoring box by the numeric keypad keys / * - + . : settings touche1
''' to touche5, read by pointage.TextBox1_KeyPress. OK stores them; each box holds one character.
''' </summary>
Public Class Dialogpersotouches

    ''' <summary>
    ''' The boxes are filled again from the stored settings at each opening, so whatever Cancel
    ''' leaves typed is not kept.
    ''' </summary>
    Private Sub Dialogpersotouches_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = trans("TouPaveNum") & " - WindPointage"
        Cancel_Button.Text = trans("Annuler")
        TextBox1.Text = My.Settings.touche1
        TextBox2.Text = My.Settings.touche2
        TextBox3.Text = My.Settings.touche3
        TextBox4.Text = My.Settings.touche4
        TextBox5.Text = My.Settings.touche5
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Every key must give a character, so a single empty box refuses the whole set and nothing
        ' is stored.
        If TextBox1.Text = "" Or TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Then
            Beep()
            Exit Sub
        End If
        ' CChar keeps only the first character of the text; "ab" gives 'a'.
        My.Settings.touche1 = CChar(TextBox1.Text)
        My.Settings.touche2 = CChar(TextBox2.Text)
        My.Settings.touche3 = CChar(TextBox3.Text)
        My.Settings.touche4 = CChar(TextBox4.Text)
        My.Settings.touche5 = CChar(TextBox5.Text)
        ' Save writes all five at once; MySettings_SettingsSaving sets every value again just
        ' before it.
        My.Settings.Save()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
