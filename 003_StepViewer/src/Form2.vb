''' <summary>
''' Runs a startup activation check. On load it reads a saved activation text from a settings file
''' next to the executable and the C: volume serial number. It then derives a number from the
''' serial, compares it with the entered code and shows either OK/START or wrong/CLOSE. Results pass
''' through shared variables declared outside this class (activation_code, activation, idemo,
''' itage_vorgabe, kbl and others), so qb5 must keep its call order. num1 repeats the comparison on
''' button clicks and saves the text box when it passes. Buttons and Timer1 open Form1 only when
''' activation_code is 0; otherwise the process ends.
''' </summary>
Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Numeric value that formel_fuer_nummer parses from TextBox2; nummern_vergleichen compares it
    ''' with activation when idemo is 1.
    ''' </summary>
    Private activation_code2 As Integer

    ' Returns information about the file system and volume associated with the specified root directory.
    Private Declare Function GetVolumeInformation Lib "kernel32" _
         Alias "GetVolumeInformationA" (ByVal lpRootPathName As String, _
                  ByVal lpVolumeNameBuffer As String, _
                  ByVal nVolumeNameSize As Integer, _
                  ByRef lpVolumeSerialNumber As Integer, _
                  ByRef lpMaximumComponentLength As Integer, _
                  ByRef lpFileSystemFlags As Integer, _
                  ByVal lpFileSystemNameBuffer As String, _
                  ByVal nFileSystemNameSize As Integer) As Integer

    ''' <summary>
    ''' Calls GetVolumeInformation for C:\ and, on success, divides the serial by kbl after kblq
    ''' runs, then shows the result in lblSerialNumber, which formel_fuer_nummer later reads back.
    ''' </summary>
    Public Sub nummer_lesen()

        ' -----------------------------------------------------------
        ' Return the Volume Serial Number of the hard disk drive.
        ' -----------------------------------------------------------
        Dim lpRootPathName As String = "C:\"
        ' The buffers are padded with spaces so the API has room to write, and Len passes their
        ' real size of 1024.
        Dim lpVolumeNameBuffer As String = Space(1024)
        Dim lpVolumeSerialNumber As Integer
        Dim lpMaximumComponentLength As Integer
        Dim lpFileSystemFlags As Integer
        Dim lpFileSystemNameBuffer As String = Space(1024)

        Dim ergebnis As Integer

        ' -----------------------------------------------------------
        ' Returns the volume information.
        ' TRUE if all of the requested information is retrieved. 
        ' FALSE if one or more requests fails. 
        ' -----------------------------------------------------------
        ergebnis = GetVolumeInformation(lpRootPathName, lpVolumeNameBuffer, _
         Len(lpVolumeNameBuffer), lpVolumeSerialNumber, _
         lpMaximumComponentLength, lpFileSystemFlags, _
         lpFileSystemNameBuffer, Len(lpFileSystemNameBuffer))

        ' A zero result means the call failed, so the label keeps whatever text it had before.
        If ergebnis = 0 Then
            Exit Sub
        End If

        Call kblq()
        ' / is floating-point division and the result is rounded back into the Integer, e.g.
        ' serial 1000 with kbl 3 stores 333; the serial may be negative, which is why
        ' formel_fuer_nummer takes Math.Abs.
        lpVolumeSerialNumber /= kbl

        ' -----------------------------------------------------------
        ' Return the Volume Serial Number of the hard disk drive.
        ' -----------------------------------------------------------

        Me.lblSerialNumber.Text = lpVolumeSerialNumber.ToString()
    End Sub
    ''' <summary>
    ''' Changes the current drive and folder to the executable's folder so the relative name
    ''' setting.dat resolves there, then puts the file's first line into TextBox2.
    ''' </summary>
    Public Sub activate_einladen()

        Dim ipfad As String
        ipfad = System.AppDomain.CurrentDomain.BaseDirectory
        ChDrive(Mid(ipfad, 1, 1))
        ChDir(ipfad)
        Dim ipfadsetting As String = "setting.dat"

        ' Any read error jumps to L0, so a missing or unreadable file gives the same default as an
        ' absent one.
        On Error GoTo L0

        If Dir(ipfadsetting) <> "" Then

            Dim fi1 As New System.IO.FileInfo(ipfadsetting)
            Dim sr2 As New System.IO.StreamReader(ipfadsetting)

            TextBox2.Text = sr2.ReadLine
            sr2.Close()
            Exit Sub
        End If
' Default for a missing file: "0", which formel_fuer_nummer parses to 0.
L0:
        TextBox2.Text = "0"


    End Sub
    ''' <summary>
    ''' Overwrites setting.dat in the executable's folder with the current TextBox2 text; num1 calls
    ''' it only after the check passes.
    ''' </summary>
    Public Sub activate_sichern()

        Dim ipfad As String = System.AppDomain.CurrentDomain.BaseDirectory
        ChDrive(Mid(ipfad, 1, 1))
        ChDir(ipfad)

        On Error GoTo L0

        Dim ipfadsetting As String = "setting.dat"
        Dim fi1 As New System.IO.FileInfo(ipfadsetting)
        Dim sr1 As New System.IO.StreamWriter(ipfadsetting)
        sr1.WriteLine(TextBox2.Text)
        sr1.Close()
        Exit Sub

' Any failure to open or write the file ends here with a message box instead of an exception.
L0:
        MsgBox("Write-Error: You need ADMINISTRATOR-Rights to save the Activation Code and to edit Layers and Images!")

    End Sub

    ''' <summary>
    ''' Fixes the mode values before the check. With idemo set to 2, GroupBox1 is disabled, Button2
    ''' and Button6 are not enabled here and itage_vorgabe becomes 98.
    ''' </summary>
    Private Sub lizenzbox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        language = 0
        idemo = 2

        i150_mku_testversion = 50

        If idemo = 1 Then
            Button2.Enabled = True
            Button6.Enabled = True
        End If

        If idemo <> 1 Then
            GroupBox1.Enabled = False
        End If


        ' Example: idemo 0 gives a 40-day limit, while any other value, including the 2 set above,
        ' gives 98.
        If idemo = 0 Then itage_vorgabe = 40 Else itage_vorgabe = 98

        kbl2 = 14
        idemo_ende = itage_vorgabe

        Dim ipfadsetting As String = "setting.dat"
        ' Dir looks in the current folder as it is at startup, because the ChDir in
        ' activate_einladen only runs later inside qb5. If no setting.dat is found there, End
        ' stops the whole process.
        If Dir(ipfadsetting) = "" Then

            End
        End If

        ' qb5 runs the full check and sets the title, and num1 then checks again and saves the
        ' code when it passes.
        Call qb5()
        Call num1()

    End Sub
    ''' <summary>
    ''' Re-runs the comparison and sets the label and button text. On success it also writes
    ''' TextBox2 back to setting.dat.
    ''' </summary>
    Public Sub num1()
        Call nummern_vergleichen()

        Label4.Text = ""

        If activation_code = 0 Then
            Label4.Text = "Activation-Code is OK"
            Button1.Text = "START"
            Call activate_sichern()
        Else
            Label4.Text = "Sorry, your Activation-Code is wrong"
            Button1.Text = "CLOSE"
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Call num1()
    End Sub
    
    ''' <summary>
    ''' Builds registration_code from the serial label and activation_code2 from TextBox2, then
    ''' calls qb_ms to compute activation. Any error jumps to L1, which restarts from L0.
    ''' </summary>
    Public Sub formel_fuer_nummer()
        On Error GoTo L1

L0:

        registration_code = Math.Abs(Val(lblSerialNumber.Text))


        Dim nact As String
        nact = TextBox2.Text

        activation_code2 = Val(TextBox2.Text)

        Dim inumver As Integer
        idemo_weiter = 1

        ' An empty box is treated as "0", so the Mid calls below always get a last character.
        If Len(nact) = 0 Then nact = "0"

        ' Val of a letter is 0, so this detects a non-digit last character and resets the code to
        ' 0 unless that letter is Q or M.
        If Val(Mid(nact, Len(nact), 1)) = 0 And Mid(nact, Len(nact), 1) <> "0" Then
            activation_code2 = 0

            ' Trailing Q: the characters before it are parsed, e.g. "12345Q" gives 12345 and sets
            ' idemo_weiter to 0. A trailing M does the same but sets it to 2, and a code with no
            ' letter leaves it at 1.
            If Mid(nact, Len(nact), 1) = "Q" Then
                Dim nvert As String
                ' A 16-space buffer receives the copied characters, and Val ignores the trailing
                ' spaces.
                nvert = "                "
                For j = 1 To Len(nact) - 1
                    Mid(nvert, j, 1) = Mid(nact, j, 1)
                Next j
                activation_code2 = Math.Abs(Val(nvert))
                idemo_weiter = 0

            End If
            If Mid(nact, Len(nact), 1) = "M" Then
                Dim nvert As String
                nvert = "                "
                For j = 1 To Len(nact) - 1
                    Mid(nvert, j, 1) = Mid(nact, j, 1)
                Next j
                activation_code2 = Math.Abs(Val(nvert))
                idemo_weiter = 2

            End If
        End If

        inumver = Len(registration_code)


        Call qb_ms()

        Exit Sub

L1:
        GoTo L0

    End Sub


    ''' <summary>
    ''' Builds activation from registration_code's text, one character per position up to
    ''' Len(registration_code). Each digit is added once. Positions 2, 4 and 6 also add the digit
    ''' times mu2/mu4, and positions 1, 3 and 5 add it times mu3/mu4, so a 5 at position 2 adds 5 +
    ''' 5*mu2/mu4.
    ''' </summary>
    Public Sub qb_ms()

        Dim mlau As Integer

        Dim s As String

        Dim kk As Integer

        kk = Len(registration_code)
        activation = 0

        ' A zero code leaves activation at 0.
        If registration_code = 0 Then Exit Sub
        For i = 1 To kk
            s = Mid(registration_code, i, 1)
            activation += s
            If i = 2 Or i = 4 Or i = 6 Then activation += s * mu2 / mu4
            If i = 1 Or i = 3 Or i = 5 Then activation += s * mu3 / mu4

        Next i


    End Sub

    ''' <summary>
    ''' Opens a fixed web address through the shell's default handler. It has no Handles clause, so
    ''' it only runs if it is wired up elsewhere.
    ''' </summary>
    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim p As New Process()
        With p.StartInfo
            .FileName = "https://www.partner-one.example"
            .UseShellExecute = True
            .Verb = "open"

        End With
        p.Start()

    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim p As New Process()
        With p.StartInfo
            .FileName = "https://www.partner-two.example"
            .UseShellExecute = True
            .Verb = "open"

        End With
        p.Start()

    End Sub

    ''' <summary>
    ''' Starts from failure (1) and sets 0 only when the current mode's test passes. Example for
    ''' idemo 1: with kbl 7 and kbl2 14, 98 &lt;= 98 passes, while kbl 8 gives 112 and fails. idemo
    ''' 2 always passes.
    ''' </summary>
    Public Sub nummern_vergleichen()

        Call formel_fuer_nummer()

        activation_code = 1

        If idemo = 1 Then

            If activation = activation_code2 And kbl * kbl2 <= itage_vorgabe Then activation_code = 0

        End If
        If idemo = 0 Then
            ' idemo 0 needs the day count strictly between 0 and the limit, so the -1 set by
            ' pixel28x28_skalieren on a mismatch always fails.
            If itage_wird_genommen < itage_vorgabe And itage_wird_genommen > 0 Then activation_code = 0

        End If

        If idemo = 2 Then
            activation_code = 0

        End If

    End Sub

    ''' <summary>
    ''' Opens Form1 on success; otherwise, or on any error, End terminates the process.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        On Error GoTo L0

        If activation_code = 0 Then
            Form1.Show()
            Me.Hide()

        Else
            End
        End If
        Exit Sub

L0:
        End

    End Sub
    ''' <summary>
    ''' Copies each source string and then overwrites the copy with its characters in reverse order,
    ''' e.g. "abc" becomes "cba". Copying first gives the Mid statement a target of the same length.
    ''' </summary>
    Public Sub qb12()

        Dim i12 As Integer
        Dim i13 As Integer
        Dim imk As Integer
        i13 = 0
        mk1 = qb1
        For i12 = Len(qb1) To 1 Step -1
            i13 = i13 + 1
            Mid(mk1, i13, 1) = Mid(qb1, i12, 1)
        Next i12

        i13 = 0
        mk2 = qb2
        For i12 = Len(qb2) To 1 Step -1
            i13 = i13 + 1
            Mid(mk2, i13, 1) = Mid(qb2, i12, 1)
        Next i12

        i13 = 0
        mk3 = qb3
        For i12 = Len(qb3) To 1 Step -1
            i13 = i13 + 1
            Mid(mk3, i13, 1) = Mid(qb3, i12, 1)
        Next i12


        i13 = 0
        mdate = qbdate
        For i12 = Len(qbdate) To 1 Step -1
            i13 = i13 + 1
            Mid(mdate, i13, 1) = Mid(qbdate, i12, 1)
        Next i12


    End Sub
    ''' <summary>
    ''' Must run after qkl has set the sources. It takes the day count from mdatediff_datei and
    ''' forces -1 when that differs from mdatediff_reg.
    ''' </summary>
    Public Sub pixel28x28_skalieren()
        Dim idp As Integer

        Call qb12()

        Call pixel_skalieren(itage_vorgabe)
        Call pixel_berechnen(itage_vorgabe)

        itage_wird_genommen = Val(mdatediff_datei)
        If itage_wird_genommen <> Val(mdatediff_reg) Then itage_wird_genommen = -1

    End Sub
    Public Sub qkl()

        ' qb3 is assigned again three lines below, so only the later value reaches qb12.
        qb3 = "rekcufrehtom_rebmun-ipruoywonki"
        qb1 = "sgnitteS\tfosorciM\erawtfoS\RESU_TNERRUC_YEKH"
        qb2 = "1eulaVD3tceriD"
        qb3 = "2eulaVD3tceriD"

        qbdate = "tad.niw_ssalC_rsU\swodniW\tfosorciM\"

    End Sub
    ''' <summary>
    ''' Order matters: qkl sets the strings that pixel28x28_skalieren reverses. TextBox2 and the
    ''' serial label are filled before nummern_vergleichen reads them.
    ''' </summary>
    Public Sub qb5()

        Call qkl()

        kb_s = 598


        Call pixel28x28_skalieren()

        Call activate_einladen()
        Call nummer_lesen()
        Call mpc_el()

        Call nummern_vergleichen()

        If idemo = 1 Then
            ' Example: kbl3 20, kbl 2 and kbl2 14 give 20 - 14 = 6, so the title reads
            ' "Demo-Runtime 6 of 14 Days".
            Me.Text = "Demo-Runtime " & kbl3 - (kbl - 1) * kbl2 & " of " & kbl2 & " Days"
        End If
        If idemo = 0 Then
            Me.Text = "Demo-Runtime " & itage_wird_genommen & " of " & itage_vorgabe & " Days"
        End If
        If idemo = 2 Then
            Me.Text = "Demo-Runtime " & mku_testversion & " of " & i150_mku_testversion

        End If

        If activation_code = 0 Then
            Label4.Text = "Activation-Code is OK"
            Button1.Text = "START"
        Else
            Label4.Text = "Activation-Code is wrong"
            Button1.Text = "CLOSE"
        End If


    End Sub

    ''' <summary>
    ''' Stays idle while wert is 100 or after a click sets itim to -1. From the second counted tick
    ''' on, a passed check hides this form and shows Form1 again on every tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        If wert = 100 Then Exit Sub
        If itim = -1 Then Exit Sub
        itim = itim + 1
        If itim > 1 Then
            If activation_code = 0 Then
                Me.Hide()
                On Error GoTo L0
                Form1.Show()
            End If
        End If
L0:

    End Sub

    ''' <summary>
    ''' Clicking the form sets itim to -1, which stops Timer1 from opening Form1 automatically.
    ''' </summary>
    Private Sub Form4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        itim = -1
    End Sub

    Private Sub Label5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim p As New Process()
        With p.StartInfo
            .FileName = "https://www.product-site.example"
            .UseShellExecute = True
            .Verb = "open"

        End With
        p.Start()

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
    End Sub


    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub lblSerialNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
    End Sub

    Private Sub Label5_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim p As New Process()
        With p.StartInfo
            .FileName = "https://www.Product-Site.example"
            .UseShellExecute = True
            .Verb = "open"

        End With
        p.Start()
    End Sub

    Private Sub Label5_Click_3(ByVal sender As Object, ByVal e As EventArgs) Handles Label5.Click
        Dim p As New Process()
        With p.StartInfo
            .FileName = "https://www.product-site.example"
            .UseShellExecute = True
            .Verb = "open"

        End With
        p.Start()
    End Sub

    ''' <summary>
    ''' Behaves the same as Button1: Form1 on success, otherwise the process ends.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        On Error GoTo L0

        If activation_code = 0 Then
            Form1.Show()
            Me.Hide()

        Else
            End
        End If
        Exit Sub

L0:
        End
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        Call num1()
    End Sub

    ''' <summary>
    ''' Shows the current day counters and limits in one message box for inspection.
    ''' </summary>
    Private Sub Label10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label10.Click
        MsgBox("kbl " & kbl & " mdat " & mdatediff_datei & " mreg " & mdatediff_reg & " wird genom" & itage_wird_genommen & " vorgabe " & itage_vorgabe & " " & mku_testversion & " mku-tage " & i150_mku_testversion)


    End Sub

    Private Sub TextBox2_TextChanged_1(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick

    End Sub
End Class
