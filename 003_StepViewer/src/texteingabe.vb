''' <summary>
''' Text markups. While the window is open (textbox_eingabe_geoeffnet = 1) Form1 writes the cursor
''' position over the model into Label9 (X) and Label8 (Y); Insert adds the text there as markup
''' markup_anzahl + 1 (markup_felder: 1 text, 2 x, 3 y, 4 colour, 5..8 unused, the eight lines of
''' a $MARKUP entry) and switches the markups on (markup_erstellen = 1).
''' </summary>
Public Class texteingabe
    Private Sub texteingabe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        Me.Left = 0
        Me.Top = 150
        ComboBox1.Items.Clear()
        ComboBox1.Items.AddRange(New String() {"black", "blue", "green", "cyan", "red", "magenta", "yellow", "white"})
        ComboBox1.SelectedIndex = 0
        textbox_eingabe_geoeffnet = 1
    End Sub

    Private Sub texteingabe_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        textbox_eingabe_geoeffnet = 0
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim k As Integer
        If Trim(TextBox1.Text) = "" Then Exit Sub
        markup_anzahl = markup_anzahl + 1
        If markup_felder Is Nothing OrElse UBound(markup_felder, 2) < markup_anzahl Then ReDim Preserve markup_felder(8, markup_anzahl)
        For k = 1 To 8
            markup_felder(k, markup_anzahl) = "0"
        Next k
        ' The labels read "X: 123" and "Y: 45".
        markup_felder(1, markup_anzahl) = TextBox1.Text
        markup_felder(2, markup_anzahl) = Trim(Str(Val(Mid(Label9.Text, 3))))
        markup_felder(3, markup_anzahl) = Trim(Str(Val(Mid(Label8.Text, 3))))
        markup_felder(4, markup_anzahl) = ComboBox1.Text
        markup_erstellen = 1
        TextBox1.Text = ""
        Form1.Render2()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
