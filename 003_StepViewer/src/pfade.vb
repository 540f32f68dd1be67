''' <summary>
''' The folders the viewer keeps (MUP, STL, DXF, STEP, 3DS, OBJ, printer). OK takes the edited
''' folders, each ending in "\" as the code that appends file names needs it, and saves them with
''' netzwerk_sichern into net3ds.ini.
''' </summary>
Public Class pfade
    Private Sub pfade_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        TextBox1.Text = meansstruktur
        TextBox2.Text = meansstl
        TextBox3.Text = meansdxf
        TextBox4.Text = meansstep
        TextBox5.Text = means3ds
        TextBox6.Text = meansobj
        TextBox7.Text = meansprinter
    End Sub

    Private Function ordner(ByVal text As String) As String
        text = Trim(text)
        If Not text.EndsWith("\") Then text = text + "\"
        Return text
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        meansstruktur = ordner(TextBox1.Text)
        meansstl = ordner(TextBox2.Text)
        meansdxf = ordner(TextBox3.Text)
        meansstep = ordner(TextBox4.Text)
        means3ds = ordner(TextBox5.Text)
        meansobj = ordner(TextBox6.Text)
        meansprinter = ordner(TextBox7.Text)
        Form1.netzwerk_sichern()
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
