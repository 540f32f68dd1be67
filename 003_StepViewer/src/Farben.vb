''' <summary>
''' Lets the user pick model and background colors kept in shared RGB variables. Load paints Button1
''' and Button3 from them and shows English labels when language exceeds -1. Button3 stores a picked
''' color, Buttons 4 to 6 store -1, -2 or -3 in all three background components, and Button2 closes
''' the form before calling Form1.color_sichern.
''' </summary>
Public Class Farben
    Dim ifarbe As Integer = 1
    Private Sub Farben_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        Dim icolorModell As Integer
        ' RGB puts red in the low byte, matching FromWin32; RGB(255, 0, 0) gives 255, which reads
        ' back as red.
        icolorModell = RGB(i1_modell, i2_modell, i3_modell)
        Button1.BackColor = ColorTranslator.FromWin32(icolorModell)
        ' Negative components are the markers from Buttons 4 to 6, so Button3 then keeps its
        ' designer color.
        If i1_hintergrund >= 0 And i2_hintergrund >= 0 And i3_hintergrund >= 0 Then
            Button3.BackColor = ColorTranslator.FromWin32(RGB(i1_hintergrund, i2_hintergrund, i3_hintergrund))
        End If
        If language > -1 Then
            Me.Text = "Colors"
            Label2.Text = "Model Color"
            Label1.Text = "Background Color"
            Label3.Text = "Background Color Gradient"
            Label4.Text = "Background Color Gradient"
            Label5.Text = "Background Color Gradient"
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
        Form1.color_sichern()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim Dialog As New ColorDialog

        If Dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            i1_hintergrund = Dialog.Color.R
            i2_hintergrund = Dialog.Color.G
            i3_hintergrund = Dialog.Color.B
            Button3.BackColor = Dialog.Color
        End If
    End Sub

    Private Sub Button1_Click_2(sender As Object, e As EventArgs) Handles Button1.Click

        eg.Show()

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Button3's color is left as it was until the form loads again.
        i1_hintergrund = -1
        i2_hintergrund = -1
        i3_hintergrund = -1
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        i1_hintergrund = -2
        i2_hintergrund = -2
        i3_hintergrund = -2
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        i1_hintergrund = -3
        i2_hintergrund = -3
        i3_hintergrund = -3
    End Sub
End Class
