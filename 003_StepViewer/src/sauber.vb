''' <summary>
''' Lets the user merge nodes of the structure model whose x, y and z coordinates agree within a
''' tolerance, either in-process or by running the external program meakonxp.exe. The in-process
''' path collects duplicate pairs in aba and has nq sort them by descending removed number. It then
''' deletes those rows from din8, rewrites and renumbers element node references, drops elements
''' whose corner nodes now coincide, compacts the element lists and redraws through Form1.Render2.
''' sauber_testen does this for the original model and sauber_testen_kfl for the edge model. The
''' external path writes the job file pfames, starts the program, and relies on Timer1 finding the
''' marker file means.yes or means.no before it reloads the model through einladen.
''' </summary>
Public Class sauber
    Inherits Form

    ''' <summary>
    ''' is2 is set to 1 when an external run starts so Timer1 looks for the marker files. iss counts
    ''' ticks, and the value -1000 marks the result as handled so later ticks return at once.
    ''' </summary>
    Dim is2, iss As Integer
    ''' <summary>
    ''' ANSI short-path call used by GetShortPathname: once with length 0 to learn the needed buffer
    ''' size, then again to fill the buffer.
    ''' </summary>
    Private Declare Function PInvokeGetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal strLongPath As String, ByVal strShortPath As String, ByVal intBufferLen As Integer) As Integer
    Private Declare Function PInvokeGetLongPathName Lib "kernel32" Alias "GetLongPathNameA" (ByVal strShortPath As String, ByVal strLongPath As String, ByVal intBufferLen As Integer) As Integer
    ''' <summary>
    ''' Copy of in5 columns 1 to 6 for each element group, taken when the form loads; rows go up to
    ''' 200.
    ''' </summary>
    Dim in5_farben_merken(200, 6) As Integer
    ''' <summary>
    ''' Tolerance for treating two nodes as one. Each check run replaces it with Val(TextBox1.Text),
    ''' and the external job file receives it as well.
    ''' </summary>
    Dim efang As Single = 0.000001
    ''' <summary>
    ''' Node count shown in the labels; taken from neck when the form is created and again after an
    ''' external run reloads the model.
    ''' </summary>
    Dim nkp As Integer = neck
    ''' <summary>
    ''' Duplicate list filled by the node search: column 1 holds the node kept and column 2 the node
    ''' removed, in rows 1 to j4. It is sized from neck when the form is created, and
    ''' sauber_testen_kfl resizes it to neck_sim.
    ''' </summary>
    Dim aba(neck, 2) As Integer

    'Checks Nodes for identical coordinators and renumbers them
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Saves the group settings, raises the window without activating it, presets the tolerance to
    ''' 0.000001 and writes the model summary. Language 1 gives German text; any other value gives
    ''' English labels.
    ''' </summary>
    Private Sub sauber2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim ein, zwei As Integer
        For ein = 1 To ngrup
            For zwei = 1 To 6
                in5_farben_merken(ein, zwei) = in5(ein, zwei)
            Next zwei
        Next ein
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)

        wert_2 = 1
        ' With reduce_modell = 1 the check box is cleared, so Button2 runs the in-process check
        ' instead of the external one.
        If reduce_modell = 1 Then
            CheckBox1.Checked = False
        End If
        TextBox1.Text = "0.000001"
        If language = 1 Then
            If ngrup = 1 Then
                Label4.Text = "Strukturmodell hat " + Str(nkp) + " Knotenpunkte und " + Str(nel) + " Elemente sowie " + Str(ngrup) + " Elementgruppe"
            Else
                Label4.Text = "Strukturmodell hat " + Str(nkp) + " Knotenpunkte und " + Str(nel) + " Elemente sowie " + Str(ngrup) + " Elementgruppen"
            End If
        Else
            Label1.Text = "without Check:"
            Label2.Text = "with Check:"
            Label3.Text = "Tolerance:"
            Me.Text = "Checking the nodal and element numbering"
            Button2.Text = "Check nodal points"
            Label4.Text = "Structure model has " + Str(nkp) + " nodal points and " + Str(nel) + " elements and " + Str(ngrup) + " element groups"
        End If
    End Sub

    Sub d8m(ByVal X As Single, ByVal Y As Single, ByVal j1 As Integer)
        j1 = 0
        If Math.Abs(X - Y) <= efang Then
            j1 = 1
        End If
    End Sub
    ''' <summary>
    ''' Bubble sort of aba rows ie to ie+iq-1 into descending order of column 2, with column 1
    ''' swapped along. Passes repeat through the label until one makes no swap, since ja is reset to
    ''' 2 at the start of each pass. Example: removed nodes 5, 9, 7 become 9, 7, 5.
    ''' </summary>
    Sub nq(ByVal iq, ByVal ie)
        Dim i1, j1 As Integer
        Dim versatz As Integer = ie - 1
ran:
        Dim ja As Integer = 2
        For i1 = 2 + versatz To iq + versatz
            If (aba(i1 - 1, 2)) < (aba(i1, 2)) Then
                j1 = aba(i1, 2)
                aba(i1, 2) = aba(i1 - 1, 2)
                aba(i1 - 1, 2) = j1
                j1 = aba(i1, 1)
                aba(i1, 1) = aba(i1 - 1, 1)
                aba(i1 - 1, 1) = j1
                ja = 1
            End If
        Next i1
        If ja = 1 Then GoTo ran
    End Sub


    ''' <summary>
    ''' An unchecked box runs the in-process merge, on in7 for the original model or on kfl when
    ''' kantenmodell_modus is 1. A checked box runs the external merge, which is refused for the
    ''' edge model.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If CheckBox1.Checked = False Then
            If kantenmodell_modus = 0 Then
                sauber_testen()
            Else
                sauber_testen_kfl()
                Label6.Text = "Structure model has " + Str(neck) + " nodal points and " + Str(nfla) + " elements and " + Str(ngrup) + " element groups"
            End If
        Else
            If kantenmodell_modus = 1 Then
                MsgBox("Only Node-Check with the Original Modell!")
            Else
                sauber_meanskon()
            End If
        End If
    End Sub

    Sub sauber_meanskon()
        Dim verzeichnis As String
        If kantenmodell_modus = 1 Then
            sauber_testen_kfl()
            Exit Sub
        End If
        sichern()


        ' The working directory moves to the program folder, so the marker files, pfames and
        ' meakonxp.exe are all found there by relative name.
        verzeichnis = System.AppDomain.CurrentDomain.BaseDirectory
        ChDrive(Mid(verzeichnis, 1, 1))
        ChDir(verzeichnis)

        ' Polling is armed before the start: is2 = 1 tells Timer1 to look for marker files, and
        ' iss = 0 clears the handled mark.
        Timer1.Enabled = True
        is2 = 1
        iss = 0
        ' Leftover marker files from an earlier run are deleted so they are not read as this run's
        ' result.
        If Dir("means.yes") = "" Then
            GoTo geh1
        Else
            Kill("means.yes")
        End If
geh1:
        If Dir("means.no") = "" Then
        Else
            Kill("means.no")
        End If

        ' The tolerance must be read before jobfile_meanskon, because the job file writes efang.
        efang = Val(TextBox1.Text)
        Call jobfile_meanskon()
        If language = 0 Then
            Text = "Bitte warten..."
        Else
            Text = "Please wait..."
        End If

        ' ShellExecute with the open verb starts the program from the current directory.
        ' WaitForExit then blocks this thread until the program exits or about 999000 seconds
        ' pass; a timeout only shows a message box.
        Dim p As New System.Diagnostics.Process

        With p.StartInfo
            .UseShellExecute = True
            .FileName = "meakonxp.exe"
            .WindowStyle = ProcessWindowStyle.Normal
            .Verb = "open"
        End With
        p.Start()
        ' Warten, bis dieser Prozess beendet ist:
        If p.WaitForExit(999000000) = False Then
            MsgBox("Anwendung musste durch das eigene Programm beendet werden!")
        End If


    End Sub

    ''' <summary>
    ''' Writes the job file pfames line by line: a code line, the short path of the model, the
    ''' output path meansstruktur + cad.mup, the keyword SHEL3, 10, the tolerance and three zeros.
    ''' datei_name receives the same output path.
    ''' </summary>
    Sub jobfile_meanskon()
        Dim journalin As New System.IO.FileInfo("pfames")
        Dim input As New System.IO.StreamWriter("pfames")
        input.WriteLine(" 101")
        Dim datei_lang1 As String = GetShortPathname(meansstruktur + meansfile)
        input.WriteLine(datei_lang1)

        input.WriteLine(meansstruktur + "cad.mup")
        datei_name = meansstruktur + "cad.mup"

        input.WriteLine("SHEL3")
        input.WriteLine("10")
        ' Str writes a leading space for a positive tolerance and can use exponent notation for
        ' small values such as 0.000001.
        input.WriteLine(Str(efang))
        input.WriteLine("0")
        input.WriteLine("0")
        input.WriteLine("0")
        input.Close()
        Return

    End Sub

    Function GetShortPathname(LongPathName As String) As String

        ' Diese Funktion liefert den kurzen Namen eines
        ' existierenden langen Pfades.

        If Mid(LongPathName, 2, 1) = " " Then
            LongPathName = Mid(LongPathName, 3, Len(LongPathName))
        End If
        If Mid(LongPathName, 1, 1) = " " Then
            LongPathName = Mid(LongPathName, 2, Len(LongPathName))
        End If

        Dim buffer As String = " " ' Puffervariable zuweisen
        ' Kurzen Namen holen:
        Dim R As Integer = PInvokeGetShortPathName(LongPathName,
        buffer, 0)
        ' The call with length 0 returns the needed size including the terminating zero, or 0 on
        ' failure. On failure the name test.fem with length 8 is used instead.
        If R = 0 Then
            LongPathName = "test.fem"
            buffer = "test.fem"
            R = 8
        Else
            ' Otherwise the buffer is made R-1 spaces long before the second call fills it.
            buffer = Space(R - 1)
        End If
        PInvokeGetShortPathName(LongPathName, buffer, R)
        ' Zurückliefern:
        Return buffer
    End Function

    ''' <summary>
    ''' While an external run is pending, each tick looks for the marker files. means.yes is deleted
    ''' once read, while means.no stays until the next run deletes it. If both exist, the failure
    ''' branch wins because soso is overwritten with 2.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If iss = -1000 Then
            Exit Sub
        Else
            iss = iss + 1
            Dim soso, test1 As Integer
            If is2 = 1 Then
                soso = 0
                If Dir("means.yes") = "" Then

                Else
                    soso = 1
                    Kill("means.yes")
                End If

                If Dir("means.no") = "" Then

                Else
                    soso = 2
                End If

                ' On success, wert is set to 1 before einladen reloads the model. The node count
                ' and summary are then refreshed and polling stops.
                If soso = 1 Then
                    wert = 1
                    einladen()

                    nkp = neck
                    If language = 1 Then
                        If ngrup = 1 Then
                            Label6.Text = "Strukturmodell hat " + Str(nkp) + " Knotenpunkte und " + Str(nel) + " Elemente sowie " + Str(ngrup) + " Elementgruppe"
                        Else
                            Label6.Text = "Strukturmodell hat " + Str(nkp) + " Knotenpunkte und " + Str(nel) + " Elemente sowie " + Str(ngrup) + " Elementgruppen"
                        End If
                    Else
                        Label6.Text = "Structure model has " + Str(nkp) + " nodal points and " + Str(nel) + " elements and " + Str(ngrup) + " element groups"
                    End If

                    iss = -1000
                    Timer1.Enabled = False
                End If
                If soso = 2 Then
                    iss = -1000
                    Timer1.Enabled = False
                    MsgBox("Check Numbering was not successful!")
                End If
                If soso = 1 Then
                    Dim kreisi As Integer
                    Dim rot1, gruen1, blau1 As Integer

                    For ein = 1 To ngrup
                        For zwei = 4 To 6
                        Next zwei
                    Next ein
                    ' Splits the color of group ngr into bytes, using RGB(0,0,255) when the stored
                    ' value is 0. For 16711680, rot1 = 255, gruen1 = 0 and blau1 = 0, and
                    ' RGB(blau1, gruen1, rot1) rebuilds 16711680.
                    kreisi = in5(ngr, 6)
                    If (kreisi = 0) Then
                        kreisi = RGB(0, 0, 255)
                    End If
                    rot1 = Int(kreisi / 65536)
                    gruen1 = Int((kreisi - (65536 * rot1)) / 256)
                    blau1 = Int(kreisi - ((65536 * rot1) + (256 * gruen1)))
                    test1 = RGB(blau1, gruen1, rot1)
                    Form1.Render2()

                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges coincident nodes of the original model. It finds duplicate pairs and deletes the
    ''' higher-numbered node of each from din8. It then points element references to the kept node,
    ''' shifts numbers down to close the gaps and drops collapsed elements.
    ''' </summary>
    Sub sauber_testen()
        efang = Val(TextBox1.Text)
lll2:
        Dim ein1, ein, zwei, j4, j5 As Integer
        Dim auf1, auf2 As Single
        ein1 = 0
        j4 = 0
geh2:
        ' Every pair ein1 < ein is compared, with ein1 running from 1 to neck-1 through geh2. A
        ' pair is a duplicate only when all three coordinates differ by at most efang, and the
        ' first differing coordinate skips to the next ein.
        ein1 = ein1 + 1
        For ein = ein1 + 1 To neck
            For zwei = 1 To 3
                auf1 = din8(ein1, zwei)
                auf2 = din8(ein, zwei)
                j5 = 0
                If Math.Abs(auf1 - auf2) <= efang Then
                    j5 = 1
                End If
                If j5 = 1 Then
                Else
                    GoTo nicht_ruhe2
                End If
            Next zwei

            ' A node already recorded as removed is not added again. With nodes 1, 2 and 3 at one
            ' point, pairs (1,2) and (1,3) are stored and (2,3) is skipped.
            If j4 = 0 Then GoTo 101
            For j1 = 1 To j4
                If (ein = aba(j1, 2)) Then
                    If (ein1 < aba(j1, 1)) Then aba(j1, 1) = ein1
                    GoTo nicht_ruhe2
                End If
            Next j1
101:
            ' Stops before anything is changed when the next duplicate would make the count reach
            ' neck*0.8. With neck = 100 that is the 80th.
            If j4 + 1 >= neck * 0.8 Then
                MsgBox("Model has more than " + Str(neck * 0.8) + " bad Nodes!")
                Exit Sub
            End If
            j4 = j4 + 1
            aba(j4, 1) = ein1
            aba(j4, 2) = ein
nicht_ruhe2:
        Next ein
        If ein1 < neck - 1 Then GoTo geh2

        If j4 = 0 Then GoTo nicht_ruhe

        ' Highest removed node first, so each deletion below leaves the numbers of the nodes still
        ' to be deleted unchanged.
        Call nq(j4, 1)
        Dim djy, ih, i1, inn As Integer
        Dim ie, i3, ea As Integer
        ' djy is the current node count. Removing node ie moves rows ie+1 to djy down by one; the
        ' last node needs no move. Example: with neck = 5, removing 4 then 2 moves row 5 to 4,
        ' then rows 3 and 4 to 2 and 3, leaving neck = 3.
        djy = neck
        For ih = 1 To j4
            ie = aba(ih, 2)
            i3 = aba(ih, 1)
            ea = aba(ih, 2)
            If ie = djy Then
                GoTo lll1
            End If
            inn = ie + 1
            For i1 = inn To djy
                For j1 = 1 To 3
                    din8(i1 - 1, j1) = din8(i1, j1)
                Next j1
            Next i1
lll1:       djy = djy - 1
        Next ih

        neck = djy


        Dim ja, jh, jk As Integer
        ' Every in7 reference to a removed node is replaced by its kept node. Each element's node
        ' count comes from column 2 of its group's in5 row.
        For j1 = 1 To j4


            For j2 = 1 To nel
                ja = in5(le(j2), 2)

                For j3 = 1 To ja

                    If in7(j2, j3) = aba(j1, 2) Then
                        in7(j2, j3) = aba(j1, 1)
                    End If
                Next j3
            Next j2
        Next j1
        ' Each reference drops by the number of removed nodes below it. With aba in descending
        ' order, the first row holding a smaller number gives that count as j4+1-j1. Example: with
        ' 4 and 2 removed, reference 5 becomes 3, 3 becomes 2 and 1 stays 1.
        For j2 = 1 To nel
            ja = in5(le(j2), 2)

            For j3 = 1 To ja
                jk = in7(j2, j3)
                jh = 0
                For j1 = 1 To j4


                    If jk > aba(j1, 2) Then
                        jh = j4 + 1 - j1
                        GoTo luecke
                    End If
                Next j1
luecke:         in7(j2, j3) = jk - jh
            Next j3
        Next j2
nicht_ruhe:
        Dim j8 As Integer

        j8 = neck
        If j8 = neck Then GoTo may
        Dim k3, k4 As Integer
        k3 = 0
        k4 = 0
        For j1 = 1 To ngrup
            If in5(j1, 2) = 2 Then k3 = 1
            If in5(j1, 2) > 2 Then k4 = 1

        Next j1
        If (k3 = 1 And k4 = 1) Then
        Else
            If ((in5(1, 2) = 8) And (in5(1, 3) > 70)) Then
                ngr = ngrup
                Dim jjjj As Integer
                jjjj = 0
                For j1 = 1 To nel
                Next j1
                ngrup = ngr
                If (jjjj = nel) Then
                    ngrup = ngrup - 1
                    in5(ngrup, 1) = 3
                    in5(ngrup, 2) = 6
                    in5(ngrup, 3) = 80
                    For i = 1 To nel
                        le(i) = ngrup
                    Next i
                End If
            End If
            If (in5(1, 3) = 70) Then
                For i = 1 To nel
                    If (in7(i, 1) = in7(i, 2)) Then
                        le(i) = 0
                    ElseIf (in7(i, 1) = in7(i, 3)) Then
                        le(i) = 0
                    ElseIf (in7(i, 1) = in7(i, 4)) Then
                        le(i) = 0
                    ElseIf (in7(i, 2) = in7(i, 3)) Then
                        le(i) = 0
                    ElseIf (in7(i, 2) = in7(i, 4)) Then
                        le(i) = 0
                    ElseIf (in7(i, 3) = in7(i, 4)) Then
                        le(i) = 0
                    End If
                Next i

            End If
        End If
may:
        Dim jp As Integer

        ' Applies only when group 1 has more than two nodes per element and an in5 column 3 value
        ' below 70. Any element with a repeated number among its first three references is then
        ' marked le = 0, and jp counts these.
        If ((in5(1, 3) < 70) And (in5(1, 2) > 2)) Then

            jp = 0
            For i = 1 To nel
                If (in7(i, 1) = in7(i, 2)) Then
                    le(i) = 0
                    jp = jp + 1
                ElseIf (in7(i, 1) = in7(i, 3)) Then
                    le(i) = 0
                    jp = jp + 1
                ElseIf (in7(i, 2) = in7(i, 3)) Then
                    le(i) = 0
                    jp = jp + 1
                End If
            Next i


        End If


        ' Moves surviving elements to the front in le, in7 and kfl; nfla and nel are the new count.
        nfla = 0
        ' kfl columns 1 to 3 get the three node numbers, column 4 repeats the first, and column 10
        ' holds the new element index.
        For i = 1 To nel
            If le(i) <> 0 Then
                nfla = nfla + 1
                le(nfla) = le(i)
                For jp = 1 To 3
                    kfl(nfla, jp) = in7(i, jp)
                    in7(nfla, jp) = in7(i, jp)
                Next jp
                kfl(nfla, 10) = nfla
                kfl(nfla, 4) = in7(i, 1)
            End If
        Next i
        nel = nfla

        Form1.Render2()
    End Sub

    ''' <summary>
    ''' Same duplicate search, deletion and renumbering as sauber_testen, but for the edge model.
    ''' References live in kfl with three nodes per entry, and collapsed entries are marked in the
    ''' local j6 instead of le.
    ''' </summary>
    Sub sauber_testen_kfl()
        ' ReDim discards earlier contents and sizes the duplicate list by neck_sim.
        ReDim aba(neck_sim, 2)
        efang = Val(TextBox1.Text)
lll2:
        Dim ein1, ein, zwei, j4, j5 As Integer
        Dim auf1, auf2 As Single
        ein1 = 0
        j4 = 0
geh2:
        ein1 = ein1 + 1
        For ein = ein1 + 1 To neck
            For zwei = 1 To 3
                auf1 = din8(ein1, zwei)
                auf2 = din8(ein, zwei)
                j5 = 0
                If Math.Abs(auf1 - auf2) <= efang Then
                    j5 = 1
                End If
                If j5 = 1 Then
                Else
                    GoTo nicht_ruhe2
                End If
            Next zwei

            If j4 = 0 Then GoTo 101
            For j1 = 1 To j4
                If (ein = aba(j1, 2)) Then
                    If (ein1 < aba(j1, 1)) Then aba(j1, 1) = ein1
                    GoTo nicht_ruhe2
                End If
            Next j1
101:
            ' As in sauber_testen, it returns with din8 and kfl unchanged once the duplicate count
            ' would reach neck*0.8.
            If j4 + 1 >= neck * 0.8 Then
                MsgBox("Model has more than " + Str(neck * 0.8) + " bad Nodes!")
                Exit Sub
            End If
            j4 = j4 + 1
            aba(j4, 1) = ein1
            aba(j4, 2) = ein
nicht_ruhe2:
        Next ein
        If ein1 < neck - 1 Then GoTo geh2

        If j4 = 0 Then GoTo nicht_ruhe

        Call nq(j4, 1)
        Dim djy, ih, i1, inn As Integer
        Dim ie, i3, ea As Integer
        djy = neck
        For ih = 1 To j4
            ie = aba(ih, 2)
            i3 = aba(ih, 1)
            ea = aba(ih, 2)
            If ie = djy Then
                GoTo lll1
            End If
            inn = ie + 1
            For i1 = inn To djy
                For j1 = 1 To 3
                    din8(i1 - 1, j1) = din8(i1, j1)
                Next j1
            Next i1
lll1:       djy = djy - 1
        Next ih

        neck = djy


        Dim ja, jh, jk As Integer
        For j1 = 1 To j4


            For j2 = 1 To nel
                ' Each kfl entry is treated as having exactly three node references.
                ja = 3

                For j3 = 1 To ja

                    If kfl(j2, j3) = aba(j1, 2) Then
                        kfl(j2, j3) = aba(j1, 1)
                    End If
                Next j3
            Next j2
        Next j1
        For j2 = 1 To nel
            ja = 3

            For j3 = 1 To ja
                jk = kfl(j2, j3)
                jh = 0
                For j1 = 1 To j4


                    If jk > aba(j1, 2) Then
                        jh = j4 + 1 - j1
                        GoTo luecke
                    End If
                Next j1
luecke:         kfl(j2, j3) = jk - jh
            Next j3
        Next j2
nicht_ruhe:

        ' j6 holds 1 for kept entries and 0 for entries with a repeated node; j7 counts the zeros.
        Dim j6(nel) As Object
        For i = 1 To nel
            j6(i) = 1
        Next i
        Dim j7 As Integer
        j7 = 0
        For i = 1 To nel
            If (kfl(i, 1) = kfl(i, 2)) Then
                j6(i) = 0
                j7 = j7 + 1
            ElseIf (kfl(i, 1) = kfl(i, 3)) Then
                j6(i) = 0
                j7 = j7 + 1
            ElseIf (kfl(i, 2) = kfl(i, 3)) Then
                j6(i) = 0
                j7 = j7 + 1
            End If
        Next i


        ' Compacts kfl in place. Unlike sauber_testen, column 10 stores each entry's index before
        ' compaction, and nel becomes the kept count.
        nfla = 0
        For i = 1 To nel
            If (j6(i) <> 0) Then
                nfla = nfla + 1
                j6(nfla) = j6(i)
                For jp = 1 To 3
                    kfl(nfla, jp) = kfl(i, jp)
                Next jp
                kfl(nfla, 10) = i
                kfl(nfla, 4) = kfl(i, 1)
            End If
        Next i
        nel = nfla
        ' The summary here is written in English only, whatever the language setting.
        Label6.Text = "Structure model has " + Str(neck) + " nodal points and " + Str(nfla) + " elements and " + Str(ngrup) + " element groups"
        Form1.Render2()

    End Sub

End Class
