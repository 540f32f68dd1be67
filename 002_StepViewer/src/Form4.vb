' Runs an activation check when the form loads, then either opens Form3 or ends the program. Load
' fixes the mode values, ends at once without setting.dat in the current folder, and takes input
' and output paths from the command line. qb5 then prepares strings and trial-day values, reloads
' settings, reads the C: volume serial and calls nummern_vergleichen, which turns that serial into
' a number (formel_fuer_nummer, qb_ms) and compares it with the code typed in TextBox2. The result
' sits in the shared activation_code, where 0 means accepted, and Button1 or Timer1 act on it;
' most other state (wert5, kbl, itage_*, the paths) lives outside this class.
Imports System.IO
Public Class Form4

    ''' <summary>
    ''' ANSI API call; the name buffers must be preallocated strings the API writes into, and the
    ''' serial comes back through the ByRef Integer.
    ''' </summary>
    Private Declare Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer

    ''' <summary>
    ''' Number taken from TextBox2 by formel_fuer_nummer and compared with activation in
    ''' nummern_vergleichen.
    ''' </summary>
    Private activation_code2 As Integer
    ''' <summary>
    ''' Shows a number derived from the C: serial in lblSerialNumber; if the API call fails the
    ''' label keeps its old text and formel_fuer_nummer reads that instead.
    ''' </summary>
    Public Sub nummer_lesen()
        Dim Laufwerk, Volumename As String
        Dim Volumeseriennr, MaxDateinamenLen, DateiSystemFlags As Integer
        Dim Dateisystemname As String
        Laufwerk = "C:\"
        Volumename = Space$(1024)
        Dateisystemname = Space$(1024)
        If GetVolumeInformation(Laufwerk, Volumename, Len(Volumename), Volumeseriennr, MaxDateinamenLen, DateiSystemFlags, Dateisystemname, Len(Dateisystemname)) = 0 Then
            Exit Sub
        Else
            ' The raw serial goes into wert_s before kblq runs, and the serial is divided by kbl
            ' only afterwards.
            wert_s = Volumeseriennr
            Call kblq()
            ' "/" yields a Double, which is rounded back into the Integer before display.
            Volumeseriennr = Volumeseriennr / kbl
            lblSerialNumber.Text = Volumeseriennr.ToString
        End If
    End Sub
    ''' <summary>
    ''' Reads setting.dat line by line: activation code, input path, output path, viewer path, the
    ''' same order activate_sichern writes them.
    ''' </summary>
    Public Sub activate_einladen()
        Dim zeich, dateiname As String
        zeich = System.AppDomain.CurrentDomain.BaseDirectory
        ' Switching drive and directory to the executable's folder makes the relative
        ' "setting.dat" resolve there.
        ChDrive(Mid(zeich, 1, 1))
        ChDir(zeich)
        dateiname = "setting.dat"
        On Error GoTo l1
        ' A missing file, or an error before the first path is read, lands at l1 and puts "0" into
        ' TextBox2.
        If Dir(dateiname) <> "" Then
            Dim dateiquelle As New FileInfo(dateiname)
            Dim sr_quelle As New StreamReader(dateiname)
            Me.TextBox2.Text = sr_quelle.ReadLine

            ' wert5 is 1 when Load found a command-line input path; stopping after the code line
            ' keeps those paths from being replaced, and wert5 is cleared so a later call reads
            ' everything.
            If wert5 = 1 Then
                wert5 = 0
                sr_quelle.Close()
                Exit Sub
            End If

            ' Any failure while reading the three path lines skips straight to closing the reader.
            On Error GoTo l0
            cad_file_input = sr_quelle.ReadLine
            cad_file_output = sr_quelle.ReadLine
            pfadname_viewer = sr_quelle.ReadLine
l0:

            sr_quelle.Close()

            ' With no stored input path, both paths default to CAD files under the executable's
            ' Converter folder.
            If cad_file_input = "" Then

                Dim zeich2 As String
                zeich2 = System.AppDomain.CurrentDomain.BaseDirectory
                cad_file_input = zeich2 & "Converter\STEP\CAD.STP"
                cad_file_output = zeich2 & "Converter\MUP\CAD.MUP"
            End If


            Dim j, i As Integer

            ' Every "=" becomes a space, so "C:\My=Files\a.stp" turns into "C:\My Files\a.stp";
            ' the same is done to the output path.
            i = Len(cad_file_input)
            For j = 1 To i
                If Mid(cad_file_input, j, 1) = "=" Then Mid(cad_file_input, j, 1) = " "
            Next j

            i = Len(cad_file_output)
            For j = 1 To i
                If Mid(cad_file_output, j, 1) = "=" Then Mid(cad_file_output, j, 1) = " "
            Next j

            Exit Sub
        End If
l1:
        Me.TextBox2.Text = "0"
    End Sub
    ''' <summary>
    ''' Overwrites setting.dat in the executable's folder with four lines in the order
    ''' activate_einladen reads them; any failure only shows the message box.
    ''' </summary>
    Public Sub activate_sichern()
        Dim zeich, dateiname As String
        zeich = System.AppDomain.CurrentDomain.BaseDirectory
        ChDrive(Mid(zeich, 1, 1))
        ChDir(zeich)

        On Error GoTo l0
        dateiname = "setting.dat"
        Dim dateiquelle As New FileInfo(dateiname)

        Dim sr_quelle As New StreamWriter(dateiname)
        sr_quelle.WriteLine(Me.TextBox2.Text)
        sr_quelle.WriteLine(cad_file_input)
        sr_quelle.WriteLine(cad_file_output)
        sr_quelle.WriteLine(pfadname_viewer)
        sr_quelle.Close()
        Exit Sub
l0:
        MsgBox("Write-Error: You need ADMINISTRATOR-Rights to save the Activation Code and to edit Layers and Images!")
    End Sub
    ''' <summary>
    ''' idemo is fixed to 2 here, so GroupBox1 is disabled, itage_vorgabe becomes 98 and
    ''' nummern_vergleichen accepts regardless of the entered code.
    ''' </summary>
    Private Sub lizenzbox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        idemo = 2

        i150_mku_testversion = 40

        If idemo = 1 Then Button2.Enabled = True
        If (idemo <> 1) Then Me.GroupBox1.Enabled = False

        If idemo = 0 Then
            itage_vorgabe = 30
        Else
            itage_vorgabe = 98
        End If

        kbl2 = 14
        idemo_ende = itage_vorgabe


        ' End stops the whole program when setting.dat is absent from the current directory.
        If Dir("setting.dat") = "" Then End


        ' Argument 0 is the executable. Argument 1 is the input path, and any later argument
        ' becomes the output path, with the last one winning.
        Dim cmdline() = Environment.GetCommandLineArgs()
        Dim Ende As Integer = cmdline.Length - 1
        Dim c As Integer
        For c = 1 To Ende
            If c = 1 Then
                cad_file_input = cmdline(c)
            Else
                cad_file_output = cmdline(c)
            End If
        Next c

        Dim j, i As Integer

        i = Len(cad_file_input)
        For j = 1 To i
            If Mid(cad_file_input, j, 1) = "=" Then Mid(cad_file_input, j, 1) = " "
        Next j

        i = Len(cad_file_output)
        For j = 1 To i
            If Mid(cad_file_output, j, 1) = "=" Then Mid(cad_file_output, j, 1) = " "
        Next j

        ' A command-line input path makes activate_einladen keep the paths just set instead of
        ' reading them from the file.
        If cad_file_input <> "" Then
            wert5 = 1
            wert55 = 1
        End If
        ' qb5 must run first, because it fills TextBox2 and lblSerialNumber, which num1's
        ' comparison reads.
        Call qb5()

        Call num1()

    End Sub
    ''' <summary>
    ''' Repeats the comparison and, on success, saves the current code and paths through
    ''' activate_sichern, so command-line paths also end up in setting.dat.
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
    ''' <summary>
    ''' Lets the user re-check after typing a new code.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click


        num1()
    End Sub
    ''' <summary>
    ''' Sets registration_code from the serial label and activation_code2 from TextBox2, handling a
    ''' trailing letter, then computes activation through qb_ms.
    ''' </summary>
    Public Sub formel_fuer_nummer()

        On Error GoTo l1

l0:
        registration_code = Math.Abs(Val(Me.lblSerialNumber.Text))
        Dim i, j As Integer

        Dim stringx As String
        stringx = Me.TextBox2.Text
        activation_code2 = Val(Me.TextBox2.Text)

        idemo_weiter = 1
        ' Val of a letter is 0 and it is not the digit "0", so this picks a code ending in a
        ' non-digit; such a code counts as 0 unless the letter is Q or M.
        If Val(Mid(stringx, Len(stringx), 1)) = 0 And Mid(stringx, Len(stringx), 1) <> "0" Then
            activation_code2 = 0

            If Mid(stringx, Len(stringx), 1) = "Q" Then
                ' The characters before the letter are copied into a 16-space buffer and read by
                ' Val, so "12345Q" gives 12345 and idemo_weiter 0, while "12345M" gives 12345 and
                ' idemo_weiter 2; other codes leave idemo_weiter at 1.
                Dim b1$ = "                "
                Dim a1, j1, k As Integer
                a1 = Len(stringx) - 1
                For j1 = 1 To a1
                    Mid(b1, j1, 1) = Mid(stringx, j1, 1)
                Next j1
                activation_code2 = Math.Abs(Val(b1))
                idemo_weiter = 0
            End If

            If Mid(stringx, Len(stringx), 1) = "M" Then
                Dim b1$ = "                "
                Dim a1, j1, k As Integer
                a1 = Len(stringx) - 1
                For j1 = 1 To a1
                    Mid(b1, j1, 1) = Mid(stringx, j1, 1)
                Next j1
                activation_code2 = Math.Abs(Val(b1))
                idemo_weiter = 2
            End If
        End If


        i = Len(registration_code)

        qb_ms()
        Exit Sub

l1:
        GoTo l0
    End Sub

    ''' <summary>
    ''' Builds activation from the text form of registration_code: every character adds its digit
    ''' value, characters 1, 3 and 5 also add digit*mu3/mu4, and characters 2, 4 and 6 add
    ''' digit*mu2/mu4; for 123 the sum is 1 + mu3/mu4 + 2 + 2*mu2/mu4 + 3. A zero registration_code
    ''' leaves activation at 0.
    ''' </summary>
    Public Sub qb_ms()
        Dim a As Integer
        a = Len(registration_code)
        activation = CDbl(0)

        If registration_code <> 0 Then
            Dim b As String
            Dim i As Integer
            For i = 1 To a
                b = Mid(registration_code, i, 1)
                activation = CDbl(CDbl(activation) + CDbl(b))

                If i = 2 Or i = 4 Or i = 6 Then activation = CDbl(CDbl(activation) + (CDbl(b) * mu2 / mu4))
                If i = 1 Or i = 3 Or i = 5 Then activation = CDbl(CDbl(activation) + (CDbl(b) * mu3 / mu4))

            Next
        End If

    End Sub

    ''' <summary>
    ''' Opens the page with the shell's default handler; UseShellExecute is required to launch a URL
    ''' this way.
    ''' </summary>
    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim proc1 As New System.Diagnostics.Process
        With proc1.StartInfo
            .FileName = "https://www.drawingtools.example"
            .UseShellExecute = True
            .Verb = "open"
        End With
        proc1.Start()
    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim proc1 As New System.Diagnostics.Process
        With proc1.StartInfo
            .FileName = "https://www.meshsuite.example"
            .UseShellExecute = True
            .Verb = "open"
        End With
        proc1.Start()
    End Sub

    ''' <summary>
    ''' Starts from 1 (rejected) and lets only the branch matching idemo lower it to 0.
    ''' </summary>
    Public Sub nummern_vergleichen()
        Call formel_fuer_nummer()

        activation_code = 1

        If idemo = 1 Then
            ' Needs an exact match and kbl*kbl2 within itage_vorgabe: with kbl2 14 and
            ' itage_vorgabe 98, kbl 7 gives 98 and passes, kbl 8 gives 112 and fails.
            If activation = activation_code2 And kbl * kbl2 <= itage_vorgabe Then activation_code = 0
        End If

        If idemo = 0 Then
            ' The day count must lie strictly between 0 and itage_vorgabe, so the -1 set by
            ' pixel28x28_skalieren always fails here.
            If itage_wird_genommen < itage_vorgabe And itage_wird_genommen > 0 Then activation_code = 0
        End If

        If idemo = 2 Then
            activation_code = 0
        End If
    End Sub
    ''' <summary>
    ''' Accepted opens Form3 and hides this form; anything else, or an error while showing Form3,
    ''' ends the program.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error GoTo L0
        If activation_code = 0 Then
            Form3.Show()
            Me.Hide()
        Else
            End
        End If
        Exit Sub
L0:
        End
    End Sub
    ''' <summary>
    ''' Reverses qb1, qb2, qb3 and qbdate into mk1, mk2, mk3 and mdate, so "abc" becomes "cba";
    ''' copying each source first gives a target of equal length for the Mid statement to overwrite,
    ''' and qkl must have run before.
    ''' </summary>
    Public Sub qb12()
        Dim czffr As Integer
        Dim zimq As Integer
        zimq = 0

        mk1 = qb1
        For czffr = Len(qb1) To 1 Step -1
            zimq = zimq + 1
            Mid(mk1, zimq, 1) = Mid(qb1, czffr, 1)
        Next czffr

        zimq = 0

        mk2 = qb2
        For czffr = Len(qb2) To 1 Step -1
            zimq = zimq + 1
            Mid(mk2, zimq, 1) = Mid(qb2, czffr, 1)
        Next czffr

        zimq = 0

        mk3 = qb3
        For czffr = Len(qb3) To 1 Step -1
            zimq = zimq + 1
            Mid(mk3, zimq, 1) = Mid(qb3, czffr, 1)
        Next czffr

        zimq = 0

        mdate = qbdate
        For czffr = Len(qbdate) To 1 Step -1
            zimq = zimq + 1
            Mid(mdate, zimq, 1) = Mid(qbdate, czffr, 1)
        Next czffr

    End Sub
    ''' <summary>
    ''' Takes the used-day count from mdatediff_datei and sets it to -1 when it differs from
    ''' mdatediff_reg.
    ''' </summary>
    Public Sub pixel28x28_skalieren()
        Call qb12()
        Call pixel_skalieren(itage_vorgabe)
        Call pixel_berechnen(itage_vorgabe)
        itage_wird_genommen = Val(mdatediff_datei)

        If itage_wird_genommen <> Val(mdatediff_reg) Then itage_wird_genommen = -1
    End Sub
    ''' <summary>
    ''' Assigns the source strings that qb12 reverses; the second qb3 assignment replaces the first.
    ''' </summary>
    Public Sub qkl()
        qb3 = "rekcufrehtom_rebmun-ipruoywonki"
        qb1 = "sgnitteS\tfosorciM\erawtfoS\RESU_TNERRUC_YEKH"
        qb2 = "1eulaVD3tceriD"
        qb3 = "2eulaVD3tceriD"
        qbdate = "tad.niw_ssalC_rsU\swodniW\tfosorciM\"

    End Sub
    ''' <summary>
    ''' Order matters: strings and day values first, then settings, serial and mpc_el, and only then
    ''' the comparison that needs all of them.
    ''' </summary>
    Public Sub qb5()
        Call qkl()

        kb_s = 598


        Call pixel28x28_skalieren()

        Call activate_einladen()

        Call nummer_lesen()
        Call mpc_el()

        Call nummern_vergleichen()

        ' In mode 1 the title shows kbl3 - (kbl - 1) * kbl2 days, e.g. kbl3 20, kbl 2, kbl2 14
        ' gives "6 of 14 Days".
        If idemo = 1 Then Me.Text = "Demo-Runtime " & (kbl3 - (kbl - 1) * kbl2) & " of " & kbl2 & " Days"
        If idemo = 0 Then Me.Text = "Demo-Runtime " & itage_wird_genommen & " of " & itage_vorgabe & " Days"
        If idemo = 2 Then Me.Text = "Demo-Runtime MKU " & mku_testversion & " of " & i150_mku_testversion

        ' Same labels as num1, but the settings are not saved here.
        If activation_code = 0 Then
            Label4.Text = "Activation-Code is OK"
            Button1.Text = "START"
        Else
            Label4.Text = "Activation-Code is wrong"
            Button1.Text = "CLOSE"
        End If

    End Sub

    ''' <summary>
    ''' Advances automatically: while wert is not 100 and the form has not been clicked, each tick
    ''' raises itim, and once it exceeds 1 with wert5 at 0 and the code accepted, Form3 is shown.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If wert = 100 Then Exit Sub
        If itim = -1 Then Exit Sub

        itim = itim + 1

        If itim > 1 And wert5 = 0 Then
            If activation_code = 0 Then
                Me.Hide()
                On Error GoTo L0
                Form3.Show()
            End If
        End If
L0:
    End Sub

    ''' <summary>
    ''' Clicking the form sets itim to -1, which stops Timer1 from advancing on its own.
    ''' </summary>
    Private Sub Form4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        itim = -1
    End Sub

    ''' <summary>
    ''' Shows the current trial and activation values in one message box.
    ''' </summary>
    Private Sub Label6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label6.Click
        MsgBox("kbl " & kbl & " mdat " & mdatediff_datei & " mreg " & mdatediff_reg & " wird genom" & itage_wird_genommen & " vorgabe " & itage_vorgabe & " " & mku_testversion & " mku-tage " & i150_mku_testversion)
    End Sub

    Private Sub Label5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim proc1 As New System.Diagnostics.Process
        With proc1.StartInfo
            .FileName = "https://www.cadtools.example"
            .UseShellExecute = True
            .Verb = "open"
        End With
        proc1.Start()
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

    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click
        MsgBox("idemo " & idemo & " kbl " & kbl & " kbl2 " & kbl2 & " mdat " & mdatediff_datei & " mreg " & mdatediff_reg & " wird genom " & itage_wird_genommen & " vorgabe " & itage_vorgabe & " " & mku_testversion & " mku-tage " & i150_mku_testversion)
    End Sub

    Private Sub Label5_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim proc1 As New System.Diagnostics.Process
        With proc1.StartInfo
            .FileName = "https://www.cadtools.example"
            .UseShellExecute = True
            .Verb = "open"
        End With
        proc1.Start()
    End Sub

    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label9.Click
        MsgBox("idemo " & idemo & " kbl " & kbl & " kbl2 " & kbl2 & " mdat " & mdatediff_datei & " mreg " & mdatediff_reg & " wird genom " & itage_wird_genommen & " vorgabe " & itage_vorgabe & " " & mku_testversion & " mku-tage " & i150_mku_testversion)

    End Sub

    ''' <summary>
    ''' This is the handler actually wired to Label5.Click and opens the page through the shell.
    ''' </summary>
    Private Sub Label5_Click_3(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        Dim proc1 As New System.Diagnostics.Process
        With proc1.StartInfo
            .FileName = "https://www.cadtools.example"
            .UseShellExecute = True
            .Verb = "open"
        End With
        proc1.Start()
    End Sub
End Class
