''' <summary>
''' Settings dialog that reads and writes shared variables: output format (converter_filter and
''' cad_file_output), info-box mode, STEP precision, viewer executable path and a DXF colour
''' tolerance. On load it copies those variables into the controls, working out the format from the
''' last letter of the current output path. path_neu turns the selected format radio button into a
''' fixed output file path and shows it in Form3's text box. The confirm button writes every setting
''' back, closes the dialog and then calls Form4.activate_sichern, while other buttons pick the
''' viewer, open web pages or return to Form4.
''' </summary>
Public Class Form5

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' CheckBox2 is tested after CheckBox1, so if both are ticked infobox ends up as 2.
        infobox = 0
        If CheckBox1.Checked Then infobox = 1
        If CheckBox2.Checked Then infobox = 2

        converter_filter = 1 'MUP
        If RadioButton2.Checked Then converter_filter = 2
        If RadioButton3.Checked Then converter_filter = 3
        If RadioButton9.Checked Then converter_filter = 5 'DXF

        Dim laenge As Integer = Len(cad_file_output)

        ' Any state other than RadioButton5, 7 or 8 falls back to "0.5", which Form5_Load shows as
        ' RadioButton6.
        step_presicion = "0.5"
        If RadioButton5.Checked Then step_presicion = "0.9"
        If RadioButton7.Checked Then step_presicion = "0.1"
        If RadioButton8.Checked Then step_presicion = "0.01"

        ' Rebuilds cad_file_output from the final radio button state, so a format change takes
        ' effect even if no radio click fired.
        path_neu()

        pfadname_viewer = TextBox2.Text

        ' Val reads only the leading numeric part of the text, so text that does not start with a
        ' number gives 0.
        toleranz_farben_dxf = Val(TextBox1.Text)

        Me.Close()
        Form4.activate_sichern()
    End Sub

    ''' <summary>
    ''' Maps the format code to a file under the application folder, e.g. code 2 gives BaseDirectory
    ''' + "Converter\OBJ\CAD.OBJ".
    ''' </summary>
    Sub path_neu()
        converter_filter = 1 'MUP
        If RadioButton2.Checked Then converter_filter = 2
        If RadioButton3.Checked Then converter_filter = 3
        If RadioButton9.Checked Then converter_filter = 5

        Dim pfad As String
        pfad = System.AppDomain.CurrentDomain.BaseDirectory
        Dim pfad_nxt As String
        pfad_nxt = pfad + "Converter"
        Dim pfad3 As String
        pfad3 = pfad + "Converter" + "\"
        cad_file_output = pfad3 + "MUP" + "\" + "CAD.MUP"
        ' Codes 3 and above first get the STL path, and code 5 is then overwritten with the DXF
        ' path below, so only code 3 keeps STL.
        If converter_filter >= 3 Then cad_file_output = pfad3 + "STL" + "\" + "CAD.STL"
        If converter_filter = 2 Then cad_file_output = pfad3 + "OBJ" + "\" + "CAD.OBJ"
        If converter_filter = 5 Then cad_file_output = pfad3 + "DXF" + "\" + "CAD.DXF"
        Form3.TextBox1.Text = cad_file_output
    End Sub

    Private Sub Form5_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The last character of the stored path identifies the format: "P" for CAD.MUP, "J" for
        ' OBJ, "L" for STL, "F" for DXF.
        Dim laenge As Integer = Len(cad_file_output)

        If infobox = 1 Then CheckBox1.Checked = True

        ' All four format buttons are cleared first, so only the one matching the path's last
        ' letter stays checked.
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton9.Checked = False
        If Mid(cad_file_output, laenge, 1) = "P" Or Mid(cad_file_output, laenge, 1) = "p" Then RadioButton1.Checked = True
        If Mid(cad_file_output, laenge, 1) = "J" Or Mid(cad_file_output, laenge, 1) = "j" Then RadioButton2.Checked = True
        If Mid(cad_file_output, laenge, 1) = "L" Or Mid(cad_file_output, laenge, 1) = "l" Then RadioButton3.Checked = True
        If Mid(cad_file_output, laenge, 1) = "F" Or Mid(cad_file_output, laenge, 1) = "f" Then RadioButton9.Checked = True

        If infobox = 1 Then CheckBox1.Checked = True
        If infobox = 2 Then CheckBox2.Checked = True

        If step_presicion = "0.5" Then RadioButton6.Checked = True
        If step_presicion = "0.9" Then RadioButton5.Checked = True
        If step_presicion = "0.1" Then RadioButton7.Checked = True
        If step_presicion = "0.01" Then RadioButton8.Checked = True

        TextBox2.Text = pfadname_viewer
        ' Str puts a leading space before non-negative numbers, and Val ignores that space when
        ' the value is read back.
        TextBox1.Text = Str(toleranz_farben_dxf)

        ' Recomputes the path from the button just restored, which also refreshes Form3's text box
        ' when the dialog opens.
        path_neu()

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Dim prc As New Process
        With prc.StartInfo
            .FileName = "https://www.product-site.example/Converter.html"
            .UseShellExecute = True
            .Verb = "open"
        End With
        prc.Start()
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim obj As New OpenFileDialog
        Dim pfad As String
        pfad = System.AppDomain.CurrentDomain.BaseDirectory

        With obj
            .InitialDirectory = pfad
            .CheckFileExists = True
            .CheckPathExists = True
            .DefaultExt = "*.exe"
            .FileName = "*.exe"
            .Filter = "Viewer (*.EXE)|*.EXE|Alle Files (*.*)|*.*"
        End With

        Dim result As DialogResult = obj.ShowDialog()

        ' On cancel the viewer path stays unchanged, but activate_sichern below is still called.
        If result = DialogResult.OK Then
            pfadname_viewer = obj.FileName
            TextBox2.Text = obj.FileName
        End If

        obj = Nothing

        Form4.activate_sichern()


    End Sub

    ''' <summary>
    ''' Each format radio click rebuilds the output path at once, so Form3 shows the new target
    ''' before the dialog is confirmed.
    ''' </summary>
    Private Sub RadioButton1_Click(sender As System.Object, e As System.EventArgs) Handles RadioButton1.Click
        path_neu()
    End Sub


    Private Sub RadioButton9_Click(sender As System.Object, e As System.EventArgs) Handles RadioButton9.Click
        path_neu()
    End Sub

    Private Sub RadioButton3_Click(sender As System.Object, e As System.EventArgs) Handles RadioButton3.Click
        path_neu()
    End Sub

    Private Sub RadioButton2_Click(sender As System.Object, e As System.EventArgs) Handles RadioButton2.Click
        path_neu()
    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Dim prc As New Process
        With prc.StartInfo
            .FileName = "https://www.product-site.example"
            .UseShellExecute = True
            .Verb = "open"
        End With
        prc.Start()
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        Me.Close()
        ' wert5 is set to 1 before Form4 is shown. Nothing else is saved, so changes made in this
        ' dialog are discarded.
        wert5 = 1
        Form4.Show()

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when the button is checked and when it is unchecked, so the preset
    ''' is also written when selection moves away.
    ''' </summary>
    Private Sub RadioButton13_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton13.CheckedChanged
        TextBox1.Text = "0.01"
    End Sub

    Private Sub RadioButton12_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton12.CheckedChanged
        TextBox1.Text = "0.1"
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        Dim prc As New Process
        With prc.StartInfo
            .FileName = "https://www.product-site.example/youtube.mp4"
            .UseShellExecute = True
            .Verb = "open"
        End With
        prc.Start()
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox2.CheckedChanged

    End Sub

End Class
