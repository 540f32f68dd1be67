' Lets the user pick a folder and a CAD file, then loads it into the shared model arrays or hands
' it to another loader. The radio-button handlers set the shared cadfilter and conversion mode,
' point txtDirectory at the folder remembered for that file type, and call list_files, which
' filters the folder's names by their last characters. Button1_Click builds datei_name and, unless
' another form or loader takes over, calls datei_einladen, which dispatches on cadfilter. For
' ASCII STL, stl_importieren reads each facet and calls outer_einlesen for each vertex, which
' returns a node index in i1nk. cadfilter must be set before listing or loading, because the
' loaders read the selection and the folder variable that go with it.
Imports System.IO
Partial Public Class import
    ''' <summary>
    ''' Counts nodes appended by outer_einlesen; stl_importieren takes a count above zero as a
    ''' successful ASCII read and otherwise falls through to the binary importer.
    ''' </summary>
    Private neck_neu As Integer = 0
    ''' <summary>
    ''' When 1, list_files adds every file name without filtering by type.
    ''' </summary>
    Private alles_anzeigen As Integer = 0
    Private Const SW_SHOWNORMAL = 1
    Private hwnd
    Private tick1 As Integer
    Private text_netz As String
    Private datei_size As String
    Private cadfilter_alles As Integer = 0
    Private len1 As Integer
    ''' <summary>
    ''' Output of outer_einlesen: the index in din8 of the node that was matched or appended for the
    ''' last vertex parsed.
    ''' </summary>
    Private i1nk As Integer
    ''' <summary>
    ''' Timer1 tick counter; datei_einladen sets it to 1, so the next tick brings it to 2.
    ''' </summary>
    Private itick As Integer
    ''' <summary>
    ''' Counts appended nodes since the last UI refresh; at 5000 outer_einlesen pumps messages,
    ''' updates the labels and the progress bar, then resets it.
    ''' </summary>
    Private istep As Integer = 0
    Private process_beenden As Integer = 0
    Private oProcess As Process
    Public qb3 As String
    Public qb1 As String
    Public qb2 As String
    Public qbdate As String

    ''' <summary>
    ''' ANSI API that writes the short form of a path into a caller-supplied buffer and returns the
    ''' result's length, or 0 on failure; callers pass a 260-space buffer and cut it to that length.
    ''' </summary>
    Private Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal strLongPath As String, ByVal strShortPath As String, ByVal intBufferLen As Integer) As Integer
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Long, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Long) As Long

    ''' <summary>
    ''' Every handler that assigns txtDirectory.Text therefore also lists the folder through this
    ''' event, in addition to its own explicit list_files call.
    ''' </summary>
    Private Sub txtDirectory_TextChanged(sender As Object, e As EventArgs) Handles txtDirectory.TextChanged
        list_files()
    End Sub

    ''' <summary>
    ''' A missing trailing backslash is inserted before the selected name is appended. Example:
    ''' "C:\STL" plus "a.stl" gives "C:\STL\a.stl".
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If txtDirectory.Text.EndsWith("\") Then
            datei_name = txtDirectory.Text + lstFiles.SelectedItem
        Else
            datei_name = txtDirectory.Text + "\" + lstFiles.SelectedItem
        End If

        ' RadioButton4, 3 and 13 hand the load to the 3DS form, the step loader and the OBJ
        ' loader. Only the remaining choices require a selected file and go through
        ' datei_einladen.
        If RadioButton4.Checked = True Then
            _3ds.Show()
        Else
            If RadioButton3.Checked = True Then
                Me.Close()
                stepinterface.steploader_starten()
            Else
                If RadioButton13.Checked = True Then
                    obj_einladen()
                Else

                    If lstFiles.SelectedItem = "" Then
                        MsgBox("Please select a CAD-File!")
                    Else
                        If Mid$(txtDirectory.Text, Len(txtDirectory.Text), 1) = "\" Then
                            datei_name = txtDirectory.Text + lstFiles.SelectedItem
                        Else
                            datei_name = txtDirectory.Text + "\" + lstFiles.SelectedItem
                        End If

                        ' Markup and measuring-point state is cleared before each load, so that
                        ' state from the previous model does not carry into the new one.
                        markup_anzahl = 0
                        messpunkte_erzeugen = 0
                        markup_erstellen = 0
                        datei_einladen()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' In add mode (datei_hinzufügen = 1), a new group number is taken and the arrays are prepared
    ''' before the import, so the new file's elements get their own group. The eg form is reopened.
    ''' </summary>
    Public Sub datei_einladen()

        If datei_hinzufügen = 1 Then
            ngrup = ngrup + 1
            felder_anlegen()
            eg.Close()
            eg.Show()
        End If

        ProgressBar1.Visible = True
        Label6.Visible = True
        ProgressBar1.Minimum = 1
        ' 150000 matches the ceiling that outer_einlesen respects when it moves the bar.
        ProgressBar1.Maximum = 150000
        ProgressBar1.Step = 1
        ' Abort protocol: 0 means reading, 1 means the user clicked the form, and 2 means
        ' outer_einlesen has seen the request, after which the STL loop exits.
        einlesen_abbrechen = 0
        istep = 0

        ' cadfilter 0 with RadioButton10 checked merges FEM files instead of loading one.
        ' Otherwise cadfilter 0 loads through einladen, 2 through dxfkon, 1 and 11 through
        ' stl_importieren. With conversion mode on, 0, 1 and 11 start the external converter
        ' instead.
        If (cadfilter = 0) And (RadioButton10.Checked = True) Then
            Me.Close()
            fem_datei_zusammenfuegen()
        Else
            If cadfilter = 0 Then
                wert = 1.0
                If step2stl_umwandeln = 0 Then
                    einladen()
                Else
                    kontakt_stl_starten()
                End If
            End If
            ' cadfilter 22 passes the outer test, but only 2 calls dxfkon; for 22 the code goes
            ' straight to the label update.
            If cadfilter = 2 Or cadfilter = 22 Then
                If cadfilter = 2 Then
                    Call dxfkon()
                End If
            End If
            If cadfilter = 1 Or cadfilter = 11 Then
                If step2stl_umwandeln = 0 Then
                    stl_importieren()
                Else
                    kontakt_stl_starten()
                End If

            End If

            Label2.Text = "Number of Nodes= " + Str(neck)
            Label3.Text = "Number of Triangles= " + Str(nel)
            ProgressBar1.Visible = False
            Label6.Visible = False
            ' itick starts at 1, so the next tick closes the form unless a file is being added.
            Timer1.Enabled = True
            itick = 1
        End If
    End Sub

    ''' <summary>
    ''' A click on the form body during a read requests an abort; outer_einlesen notices it at its
    ''' next 5000-node checkpoint.
    ''' </summary>
    Private Sub _3dvbview_öffnen_Click(sender As Object, e As EventArgs) Handles Me.Click
        einlesen_abbrechen = 1
    End Sub

    ''' <summary>
    ''' Switching the current drive and directory to the application folder makes the relative names
    ''' "pfames" and "kontakt.exe" resolve there.
    ''' </summary>
    Private Sub _3dvbview_öffnen_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim i As Integer
        Dim text1 As String
        Dim pos1 As Integer

        sAppPath1 = System.AppDomain.CurrentDomain.BaseDirectory
        If sAppPath1_haupt = "" Then sAppPath1_haupt = sAppPath1
        ChDrive((Mid(sAppPath1, 1, 1)))
        ChDir(sAppPath1)
        Label2.Text = "Number of Nodes    = " + Str(neck)
        Label3.Text = "Number of Triangles = " + Str(nfla)
        ' The scan starts one character before the end, so a trailing backslash is skipped and
        ' text1 becomes the parent folder. Example: "C:\app\bin\" (length 11) has its backslash at
        ' 7 found, giving "C:\app\".
        len1 = Len(sAppPath1_haupt) - 1
        For i = len1 To 1 Step -1
            If Mid(sAppPath1_haupt, i, 1) = "\" Then
                Exit For
            End If
        Next i
        text1 = Mid(sAppPath1_haupt, 1, i)
        pos1 = 0
        ' Each remembered folder that contains no backslash at all (for instance an empty one) is
        ' replaced by a subfolder of that parent. For meansdxf, a forward slash also counts.
        len1 = Len(meansstruktur)
        For i = len1 To 1 Step -1
            If Mid(meansstruktur, i, 1) = "\" Then
                pos1 = 1
                Exit For
            End If
        Next i
        If pos1 = 0 Then
            meansstruktur = text1 + "MUP\"
        End If
        pos1 = 0
        len1 = Len(meansstl)
        For i = len1 To 1 Step -1
            If Mid(meansstl, i, 1) = "\" Then
                pos1 = 1
                Exit For
            End If
        Next i
        If pos1 = 0 Then
            meansstl = text1 + "STL\"
        End If
        pos1 = 0
        len1 = Len(meansdxf)
        For i = len1 To 1 Step -1
            If Mid(meansdxf, i, 1) = "\" Or Mid(meansdxf, i, 1) = "/" Then
                pos1 = 1
                Exit For
            End If
        Next i
        If pos1 = 0 Then
            meansdxf = text1 + "DXF\"
        End If
        pos1 = 0
        len1 = Len(meansstep)
        For i = len1 To 1 Step -1
            If Mid(meansstep, i, 1) = "\" Then
                pos1 = 1
                Exit For
            End If
        Next i
        If pos1 = 0 Then
            meansstep = text1 + "STEP\"
        End If
        pos1 = 0
        len1 = Len(means3ds)
        For i = len1 To 1 Step -1
            If Mid(means3ds, i, 1) = "\" Then
                pos1 = 1
                Exit For
            End If
        Next i
        If pos1 = 0 Then
            means3ds = text1 + "3DS\"
        End If
        pos1 = 0
        len1 = Len(meansobj)
        For i = len1 To 1 Step -1
            If Mid(meansobj, i, 1) = "\" Then
                pos1 = 1
                Exit For
            End If
        Next i
        If pos1 = 0 Then
            meansobj = text1 + "OBJ\"
        End If
        Text = "Load CAD-File"
        If cadfilter <= 0 Then
            cadfilter = 0
        End If

        ' Checking a radio button here fires its CheckedChanged handler. RadioButton5 selects the
        ' model list with cadfilter 0; in conversion mode RadioButton3 is used, and its handler
        ' sets cadfilter to 3 and the folder to meansstep.
        cadfilter = 0
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        If step2stl_umwandeln = 0 Then
            RadioButton5.Checked = True
        Else
            RadioButton3.Checked = True
        End If

        list_files()
    End Sub
    ''' <summary>
    ''' Writes the parameter file "pfames" in the current directory and starts kontakt.exe through
    ''' the shell. The file holds a source-type code, the source path, the target modell.mup in
    ''' meansstruktur, and fixed parameter lines. datei_name is pointed at the target. The process
    ''' is not waited for, so the target may not exist yet when this returns.
    ''' </summary>
    Public Sub kontakt_stl_starten()

        Dim Laenge As Integer
        Dim Pfad As String
        Dim Temp As String
        Dim Buffer As String
        Dim datei2 As FileInfo
        datei2 = New FileInfo("pfames")
        Dim datei As System.IO.StreamWriter
        datei = New System.IO.StreamWriter("pfames")
        Dim text1 As String = ""
        ' A code of " 1" means a model source from meansstruktur and " 6" an STL source from
        ' meansstl. Outside conversion mode no code is written and the path line is empty.
        If step2stl_umwandeln = 1 Then
            If cadfilter = 0 Then
                datei.WriteLine(" 1")
                text1 = meansstruktur + lstFiles.SelectedItem
            Else
                datei.WriteLine(" 6")
                text1 = meansstl + lstFiles.SelectedItem
            End If
        End If

        datei.WriteLine(text1)
        Pfad = meansstruktur
        Pfad = Trim$(Pfad)
        Temp = Space(260)
        ' Converts meansstruktur to its short form. If the folder doesn't exist, the API returns
        ' 0, Buffer is empty, and only "modell.mup" is written.
        Laenge = GetShortPathName(Pfad, Temp, Len(Temp))
        Buffer = Strings.Left(Temp, Laenge)
        text1 = Buffer + "modell.mup"
        datei.WriteLine(text1)
        datei.WriteLine("TRI3S")
        datei.WriteLine("10")
        ' Str always uses a period as the decimal separator, whatever the culture, and gives
        ' positive numbers a leading space.
        datei.WriteLine(Str(0.01))
        datei.WriteLine("0")
        datei.WriteLine("0")
        datei.WriteLine("0")
        datei.Close()
        datei_name = meansstruktur + "modell.mup"
        Dim oProcess As New Process()
        ' Dir looks in the current directory, which Load set to the application folder.
        If Dir("kontakt.exe") <> "" Then
            With oProcess.StartInfo
                .FileName = "kontakt.exe"
                .UseShellExecute = True
                .Verb = "open"
            End With
            oProcess.Start()
        Else
            MsgBox("STL-Baugruppen Konverter nicht gefunden!")
        End If
    End Sub

    ''' <summary>
    ''' Returns the short form of sFile, or an empty string when the API returns 0.
    ''' </summary>
    Public Function GetShortName(ByVal sFile As String) As String
        Dim lRetVal As Long, sShortPath As String
        ' Set up buffer area for API function call return
        sShortPath = Space(260)
        ' Call the function
        lRetVal = GetShortPathName(sFile, sShortPath, Len(sShortPath))
        ' Strip away unwanted characters.
        GetShortName = Mid$(sShortPath, 1, lRetVal)
    End Function

    ''' <summary>
    ''' Reads the selected ASCII STL file into din8 (nodes), kfl and in7 (triangles), in5 (group
    ''' properties) and le (element group). Unless adding, the counts start from zero. Any runtime
    ''' error, or a read that appended no node, ends at FehlerBehandlung, which retries the file as
    ''' binary STL.
    ''' </summary>
    Public Sub stl_importieren()
        Dim i As Integer
        Dim zeile As String
        Dim datei As FileInfo
        Dim reader As System.IO.StreamReader

        Dim nkn1, nkn2, nkn3 As Integer
        Dim farbwert, red, green, blue As Integer

        itick = 0

        felder_anlegen()
        If datei_hinzufügen = 0 Then
            neck = 0
            nfla = 0
            ngrup = 1
        End If
        Dim text1 As String = meansstl + lstFiles.SelectedItem

        wert = 0
        On Error GoTo FehlerBehandlung
        datei_name = text1
        datei_name_file = text1
        meansdatei = datei_name

        ' Cuts the path after its last backslash so meansstl remembers the file's folder. Example:
        ' "C:\STL\a.stl" gives "C:\STL\".
        For i = (Len(meansdatei) - 1) To 1 Step -1
            If Mid(meansdatei, i, 1) = "\" Then Exit For
        Next i

        meansstl = Mid(meansdatei, 1, i)
        Form1.netzwerk_sichern()
        datei = New FileInfo(datei_name)

        reader = New System.IO.StreamReader(datei_name)

        On Error GoTo FehlerBehandlung
        ' ReDim without Preserve clears le, so its existing elements are copied to ibe and back
        ' around the resize to capacity 3500000.
        ReDim ibe(nel)
        For i = 1 To nel
            ibe(i) = le(i)
        Next

        ReDim le(3500000)
        For i = 1 To nel
            le(i) = ibe(i)
        Next

        ' Each "outer loop" line is followed by three vertex lines. Each vertex line goes through
        ' outer_einlesen, which leaves the node index in i1nk.
        Do Until reader.EndOfStream
            zeile = reader.ReadLine
            If (InStr(1, zeile, "outer loop")) Then
                zeile = reader.ReadLine
                Call outer_einlesen(zeile)
                nkn1 = i1nk
                zeile = reader.ReadLine
                Call outer_einlesen(zeile)
                nkn2 = i1nk
                zeile = reader.ReadLine
                Call outer_einlesen(zeile)
                nkn3 = i1nk

                ' A facet is counted only if its three node indices are distinct.
                If Not (nkn1 = nkn2 Or nkn1 = nkn3) Then
                    If Not (nkn2 = nkn3) Then
                        nfla = nfla + 1
                        kfl(nfla, 1) = nkn1
                        kfl(nfla, 2) = nkn2
                        kfl(nfla, 3) = nkn3
                    End If
                End If
                kfl(nfla, 4) = kfl(nfla, 1)
                kfl(nfla, 10) = nfla
                kfl(nfla, 5) = 0

                nel = nfla
                ' Column 6 of in5 holds a packed colour. For groups 1 to 11 it repeats every four
                ' groups (1, 5 and 9 share a value, and so on), and every group from 12 up takes
                ' the fourth value.
                in5(ngrup, 1) = 6
                in5(ngrup, 2) = 3
                in5(ngrup, 3) = 60
                in5(1, 6) = 16776960
                If ngrup = 2 Then in5(2, 6) = 16711680
                If ngrup = 3 Then in5(3, 6) = 65280
                If ngrup = 4 Then in5(4, 6) = 255
                If ngrup = 5 Then in5(5, 6) = 16776960
                If ngrup = 6 Then in5(6, 6) = 16711680
                If ngrup = 7 Then in5(7, 6) = 65280
                If ngrup = 8 Then in5(8, 6) = 255
                If ngrup = 9 Then in5(9, 6) = 16776960
                If ngrup = 10 Then in5(10, 6) = 16711680
                If ngrup = 11 Then in5(11, 6) = 65280
                If ngrup >= 12 Then in5(ngrup, 6) = 255
                ' in7 mirrors the triangle's corners, and le records which group each element
                ' belongs to.
                in7(nel, 1) = kfl(nfla, 1)
                in7(nel, 2) = kfl(nfla, 2)
                in7(nel, 3) = kfl(nfla, 3)
                le(nel) = ngrup
            End If
            ' State 2 is set only by outer_einlesen after the user asks to abort; the facets read
            ' so far are kept.
            If einlesen_abbrechen = 2 Then Exit Do
        Loop
        reader.Close()

        ProgressBar1.Value = 150000
        If neck_neu > 0 Then
            ' Only group 1, rewritten on every facet, and this file's group hold an unpacked
            ' value; the groups between were packed when their files were added.
            For i = 1 To ngrup
                If i <> 1 And i <> ngrup Then Continue For
                ' Unpacks farbwert as 65536*red + 256*green + blue, then repacks with RGB, which
                ' puts red in the low byte. Example: 66051 gives red 1, green 2, blue 3, and RGB
                ' returns 197121.
                farbwert = in5(i, 6)
                red = Int(farbwert / 65536)
                green = Int((farbwert - 65536 * red) / 256)
                blue = Int(farbwert - (65536 * red + 256 * green))
                in5(i, 6) = RGB(red, green, blue)
                in5(i, 7) = red
                in5(i, 8) = green
                in5(i, 9) = blue
            Next i
            ' After a successful ASCII read, the model path is switched to modell.mup in
            ' meansstruktur and the zoom is recomputed. Exit Sub skips the binary fallback.
            Me.Close()
            meansdatei = meansstruktur + "modell.mup"
            meansfile = "modell.mup"
            Call zoom_means_berechnen()
            Exit Sub
        End If
FehlerBehandlung:
        ' The reader is closed before the binary importer opens the same file.
        If reader IsNot Nothing Then reader.Close()
        Call stl_binaer_importieren()
    End Sub

    ''' <summary>
    ''' Takes the last three space-separated numbers of a vertex line, reading right to left.
    ''' Example: "vertex 1 2 3" (length 12) finds spaces at 11, 9 and 7, and Val turns " 3", " 2"
    ''' and " 1" into sh3, sh2 and sh1.
    ''' </summary>
    Public Sub outer_einlesen(z As String)
        Dim i, lz, p1, p2 As Integer
        Dim p3 As Integer
        Dim sh1, sh2, sh3 As Single

        lz = Len(z)
        For i = (lz - 1) To 1 Step -1
            If Mid(z, i, 1) = " " Then
                sh3 = Val(Mid(z, i, lz))
                p3 = i - 1
                ' One extra space between tokens is stepped over.
                If Mid(z, p3, 1) = " " Then p3 = p3 - 1
                Exit For
            End If
        Next i

        For i = (p3) To 1 Step -1
            If Mid(z, i, 1) = " " Then
                sh2 = Val(Mid(z, i, p3 - i + 1))
                p3 = i - 1
                If Mid(z, p3, 1) = " " Then p3 = p3 - 1
                Exit For
            End If
        Next i

        For i = (p3) To 1 Step -1
            If Mid(z, i, 1) = " " Then
                sh1 = Val(Mid(z, i, p3 - i + 1))
                Exit For
            End If
        Next

        ' With RadioButton7 checked, the offset coordinates are compared for exact equality with
        ' stored nodes, walking back from the newest. The first match is returned and no node is
        ' added. This search grows with the node count.
        If RadioButton7.Checked = True Then
            p2 = neck
            If p2 > 250 And p2 < neck Then p2 = 250
            For p1 = 1 To p2
                If (sh1 - xe_z = din8(neck - p1 + 1, 1) And sh2 - ye_z = din8(neck - p1 + 1, 2) And sh3 - ze_z = din8(neck - p1 + 1, 3)) Then
                    i1nk = neck - p1 + 1
                    Exit Sub
                End If
            Next p1
        End If

        istep = istep + 1
        ' Every 5000 appended nodes, DoEvents lets the click handler run. The loop body runs once
        ' because Complete is set at once. On an abort request, the flag becomes 2 and the sub
        ' returns without appending, so i1nk keeps its previous value.
        If istep = 5000 Then
            Dim Complete As Boolean = False
            Do
                Application.DoEvents()
                System.Threading.Thread.Sleep(1)
                Complete = True
                If einlesen_abbrechen = 1 Then
                    einlesen_abbrechen = 2
                    MsgBox("Einlesung wird abgebrochen!")
                    Exit Sub
                End If
            Loop Until Complete
            Label2.Text = "Anzahl Knoten    = " + Str(neck + 1)
            Label3.Text = "Anzahl Triangles = " + Str(nfla)
            ' The bar only moves while below its maximum of 150000.
            If neck + 1 < 150000 Then
                ProgressBar1.Value = neck + 1
            End If
            istep = 0
        End If
        neck_neu = neck_neu + 1
        neck = neck + 1
        i1nk = neck
        ' Nodes are stored minus the offsets xe_z, ye_z and ze_z. These are the same offsets the
        ' duplicate search subtracts, so its comparisons line up.
        din8(neck, 1) = sh1 - xe_z
        din8(neck, 2) = sh2 - ye_z
        din8(neck, 3) = sh3 - ze_z

    End Sub
    ''' <summary>
    ''' Fills lstFiles with the file names in txtDirectory, filtered by cadfilter through explicit
    ''' upper- and lower-case tests on the last characters. Any exception, such as a missing folder,
    ''' empties txtDirectory.
    ''' </summary>
    Public Sub list_files()
        Dim i As Integer
        Dim dateien, item As Object
        Dim Directories As String

        Label7.Visible = False
        Label8.Visible = False
        Try
            lstFiles.Items.Clear()

            Dim n As Integer = 0
            Directories = " "

            dateien = Directory.GetFiles(txtDirectory.Text)
            For Each item In dateien
                n = n + 1
                len1 = Len(item)
                ' Cuts the full path after its last slash or backslash, leaving just the file
                ' name.
                For i = len1 To 2 Step -1
                    If Mid(item, i, 1) = "\" Or Mid(item, i, 1) = "/" Then
                        Directories = Mid(item, i + 1, len1)
                        Exit For
                    End If
                Next i
                len1 = Len(Directories)
                If alles_anzeigen = 1 Then
                    lstFiles.Items.Add(Directories)
                Else
                    ' cadfilter 0 keeps names whose third- and second-last characters are "mu" or
                    ' "fe", whatever the last character. Example: "part.mup" passes.
                    If cadfilter = 0 Then
                        If Mid$(Directories, len1 - 2, 1) = "m" And Mid$(Directories, len1 - 1, 1) = "u" Then lstFiles.Items.Add(Directories)
                        If Mid$(Directories, len1 - 2, 1) = "M" And Mid$(Directories, len1 - 1, 1) = "U" Then lstFiles.Items.Add(Directories)
                        If Mid$(Directories, len1 - 2, 1) = "f" And Mid$(Directories, len1 - 1, 1) = "e" Then lstFiles.Items.Add(Directories)
                        If Mid$(Directories, len1 - 2, 1) = "F" And Mid$(Directories, len1 - 1, 1) = "E" Then lstFiles.Items.Add(Directories)
                    Else
                        ' cadfilter 1 keeps names ending in "tl" or "st", so both "a.stl" and
                        ' "a.ast" are listed.
                        If cadfilter = 1 Then
                            Dim stp As Integer = 0
                            Dim stl As Integer = 0
                            If Mid$(Directories, len1, 1) = "l" Or Mid$(Directories, len1, 1) = "L" Then
                                If Mid$(Directories, len1 - 1, 1) = "t" Or Mid$(Directories, len1 - 1, 1) = "T" Then
                                    stp = 1
                                End If
                            Else

                            End If
                            If Mid$(Directories, len1, 1) = "t" Or Mid$(Directories, len1, 1) = "T" Then
                                If Mid$(Directories, len1 - 1, 1) = "s" Or Mid$(Directories, len1 - 1, 1) = "S" Then
                                    stl = 1
                                End If
                            Else

                            End If
                            If stp = 1 Or stl = 1 Then

                            Else
                                GoTo Ende
                            End If
                        End If
                        If cadfilter = 2 Then
                            If Mid$(Directories, len1, 1) = "f" Or Mid$(Directories, len1, 1) = "F" Then

                            Else
                                GoTo Ende
                            End If
                        End If

                        If cadfilter = 5 Then
                            If Mid$(Directories, len1, 1) = "J" Or Mid$(Directories, len1, 1) = "j" Then

                            Else
                                GoTo Ende
                            End If
                        End If


                        ' cadfilter 3 keeps names ending in "p" unless the character before is "i"
                        ' or "u". Example: "a.stp" is listed, but "a.zip" and "a.mup" are not.
                        If cadfilter = 3 Then
                            If Mid$(Directories, len1, 1) = "p" Or Mid$(Directories, len1, 1) = "P" Then

                            Else
                                GoTo Ende
                            End If

                            If Mid$(Directories, len1 - 1, 1) = "i" Or Mid$(Directories, len1 - 1, 1) = "I" Then
                                GoTo Ende
                            End If

                            If Mid$(Directories, len1 - 1, 1) = "u" Or Mid$(Directories, len1 - 1, 1) = "U" Then
                                GoTo Ende
                            End If

                        End If


                        If cadfilter = 4 Then
                            Label7.Visible = True
                            Label7.Text = "Für Messen muss die IGES-Datei in Freecad als AST-File exportiert und hier wieder als AST-File importiert"

                            Label8.Visible = True
                            Label8.Text = "werden. Damit kann eine Baugruppe durch mehrere STL-Dateien erstellt und gemessen werden."

                            If Mid$(Directories, len1, 1) = "s" Or Mid$(Directories, len1, 1) = "S" Then

                            Else
                                GoTo Ende
                            End If
                        End If
                        ' cadfilter values that none of the blocks above test, such as 11 or 22,
                        ' reach this line for every file.
                        lstFiles.Items.Add(Directories)
Ende:
                    End If
                End If
            Next
        Catch ex As Exception
            txtDirectory.Clear()
        End Try

    End Sub

    Private Sub btnListFiles_Click(sender As Object, e As EventArgs)
        list_files()
    End Sub

    ''' <summary>
    ''' These handlers don't test Checked, so they run when a button is unchecked as well as when it
    ''' is checked.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        cadfilter = 3
        txtDirectory.Text = meansstep
        list_files()
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        cadfilter = 1
        txtDirectory.Text = meansstl
        step2stl_umwandeln = 0
        list_files()
        RadioButton10.Enabled = True
        step2stl_umwandeln = 0
    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        cadfilter = 4
        txtDirectory.Text = means3ds
        list_files()
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        cadfilter = 2
        txtDirectory.Text = meansdxf
        step2stl_umwandeln = 0
        list_files()
    End Sub

    ''' <summary>
    ''' The dialog opens at the folder remembered for the current cadfilter. The chosen path is
    ''' shown in txtDirectory, given a trailing backslash, and stored back into that type's
    ''' variable. Form1.netzwerk_sichern runs whether or not OK was pressed.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Try
            Dim Sichern As New FolderBrowserDialog
            If cadfilter = 0 Then Sichern.SelectedPath = meansstruktur
            If cadfilter = 1 Then Sichern.SelectedPath = meansstl
            If cadfilter = 2 Then Sichern.SelectedPath = meansdxf
            If cadfilter = 3 Then Sichern.SelectedPath = meansstep
            If cadfilter = 4 Then Sichern.SelectedPath = means3ds
            If cadfilter = 5 Then Sichern.SelectedPath = meansobj
            Dim Resultat As DialogResult = Sichern.ShowDialog
            If Resultat = Windows.Forms.DialogResult.OK Then
                txtDirectory.Text = Sichern.SelectedPath
                Dim pos1 As Integer
                Dim laenge As Integer = Len(Sichern.SelectedPath)
                pos1 = 0
                If Mid(Sichern.SelectedPath, laenge, 1) <> "\" Then pos1 = 1
                If pos1 = 1 Then Sichern.SelectedPath = Sichern.SelectedPath + "\"
                If cadfilter = 0 Then meansstruktur = Sichern.SelectedPath
                If cadfilter = 1 Then meansstl = Sichern.SelectedPath
                If cadfilter = 2 Then meansdxf = Sichern.SelectedPath
                If cadfilter = 3 Then meansstep = Sichern.SelectedPath
                If cadfilter = 4 Then means3ds = Sichern.SelectedPath
                If cadfilter = 5 Then meansobj = Sichern.SelectedPath
            End If
        Finally
        End Try
        Form1.netzwerk_sichern()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton5.CheckedChanged
        cadfilter = 0
        alles_anzeigen = 0
        step2stl_umwandeln = 0
        txtDirectory.Text = meansstruktur
        list_files()
        RadioButton10.Enabled = True
    End Sub

    Private Sub lstFiles_Click(sender As Object, e As EventArgs) Handles lstFiles.Click
        datei_att()
    End Sub
    ''' <summary>
    ''' Shows the size as bytes / 1024^2 with two decimals, plus the creation time. Example: 3145728
    ''' bytes shows "3.00 MB". A file that doesn't exist shows 0.00.
    ''' </summary>
    Public Sub datei_att()

        Label4.Visible = True
        Label5.Visible = True
        datei_size = txtDirectory.Text + "\" + lstFiles.SelectedItem
        Dim Dateiinfo As New FileInfo(datei_size)
        Dim Dateigroesse As Single

        If (Dateiinfo.Exists) Then
            Dateigroesse = Dateiinfo.Length
        Else
            Dateigroesse = 0
        End If


        Dim text As String = String.Format("{0:0.00}", Dateigroesse / 1024 ^ 2)
        Label4.Text = "Size   " + text + " MB"
        Dim Anlegedatum As DateTime
        Anlegedatum = System.IO.File.GetCreationTime(datei_size)
        Label5.Text = "Date   " + CStr(Anlegedatum) ' First created


    End Sub
    Private Sub lstFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstFiles.SelectedIndexChanged
        datei_att()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        itick = itick + 1
        ' In add mode the form stays open after loading, so another file can be added.
        If itick = 2 And datei_hinzufügen = 0 Then
            Me.Close()
        End If

    End Sub

    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs)
        cadfilter = 22

        txtDirectory.Text = meansdxf
        list_files()
    End Sub

    Private Sub RadioButton7_CheckedChanged(sender As Object, e As EventArgs)
        cadfilter = 11
        txtDirectory.Text = meansstl
        list_files()
    End Sub

    Private Sub RadioButton8_CheckedChanged(sender As Object, e As EventArgs)
        cadfilter = 22
        txtDirectory.Text = meansdxf
        list_files()
    End Sub

    Private Sub RadioButton9_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton9.CheckedChanged

    End Sub

    Private Sub RadioButton8_CheckedChanged_1(sender As Object, e As EventArgs) Handles RadioButton8.CheckedChanged
        cadfilter_alles = 100
        list_files()
    End Sub

    ''' <summary>
    ''' Clicking RadioButton4 closes this form immediately and hands over to the 3DS form with
    ''' cadfilter reset to 0.
    ''' </summary>
    Private Sub RadioButton4_Click(sender As Object, e As EventArgs) Handles RadioButton4.Click
        Me.Close()
        cadfilter = 0
        _3ds.Show()
    End Sub

    ''' <summary>
    ''' Returns to replace mode: the next STL import resets the node, triangle and group counts.
    ''' </summary>
    Private Sub RadioButton11_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton11.CheckedChanged
        datei_hinzufügen = 0
    End Sub

    Private Sub RadioButton12_CheckedChanged(sender As Object, e As EventArgs)
        cadfilter = 0
        alles_anzeigen = 0
        step2stl_umwandeln = 1
        txtDirectory.Text = meansstruktur
        list_files()
        RadioButton10.Enabled = False
    End Sub

    Private Sub RadioButton13_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton13.CheckedChanged
        cadfilter = 5
        txtDirectory.Text = meansobj
        step2stl_umwandeln = 0
        list_files()
    End Sub

    Private Sub RadioButton14_CheckedChanged(sender As Object, e As EventArgs)
        cadfilter = 1
        alles_anzeigen = 0
        step2stl_umwandeln = 1
        txtDirectory.Text = meansstl
        list_files()
        RadioButton10.Enabled = False
    End Sub

    Private Sub RadioButton10_Click(sender As Object, e As EventArgs) Handles RadioButton10.Click
        ' Add mode: the next load appends to the current model as a new group instead of replacing
        ' it.
        datei_hinzufügen = 1
    End Sub
End Class
