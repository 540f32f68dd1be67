''' <summary>
''' Stand-in for editor.exe, the outside text editor that the viewer's File > Editor (003
''' Form1.2.vb) starts from its folder with the model file as its argument: the file is shown
''' in a plain text window, where it can be edited and saved (File > Save, Ctrl+S).
''' </summary>
Public Class editor

    Private datei As String = ""

    Public Shared Sub Main(args() As String)
        Application.EnableVisualStyles()
        Dim f As New editor
        If args.Length > 0 Then f.datei = args(0)
        Application.Run(f)
    End Sub

    Private Sub editor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If datei = "" Then Exit Sub
        Text = "Editor - " & datei
        If File.Exists(datei) Then TextBox1.Text = File.ReadAllText(datei)
        TextBox1.Select(0, 0)
    End Sub

    Private Sub SichernItem_Click(sender As Object, e As EventArgs) Handles SichernItem.Click
        If datei = "" Then Exit Sub
        File.WriteAllText(datei, TextBox1.Text)
    End Sub

    Private Sub BeendenItem_Click(sender As Object, e As EventArgs) Handles BeendenItem.Click
        Close()
    End Sub

End Class
