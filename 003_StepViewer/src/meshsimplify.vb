''' <summary>
''' Exports the loaded mesh as an OBJ file, runs an external simplifier on it and reports how the
''' polygon and node counts changed. Button2 reads the reduction factor and calls
''' meshsimplify_starten. That routine works in the meshlib folder: it writes file.obj and
''' file4.txt, starts meshsim.exe, and reloads file2.obj once the program exits. Shared state links
''' the steps: the factor wert_simplify, the run counter msimplification, and the before and after
''' counts nel_sim, neck_sim, nel and neck, which Load uses to show the last result again.
''' </summary>
Public Class meshsimplify

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' A polygon count of zero means no mesh is loaded, so there is nothing to export.
        If nel = 0 Then
            MsgBox("Please import a 3D-Mesh!")
        Else
            ' Counting the run first lets Load and the label block below show old and new counts
            ' side by side.
            msimplification = msimplification + 1
            ' Val reads the leading number, so the " .8" that Str writes gives 0.8, and text with
            ' no number gives 0.
            wert_simplify = CSng(Val(TextBox1.Text))
            meshsimplify_starten()
        End If
    End Sub

    Private Sub meshsimplify_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A factor of zero, on first opening or after unreadable input, falls back to 0.8.
        If wert_simplify = 0 Then wert_simplify = 0.8
        TextBox1.Text = (Str(wert_simplify))
        ' The TrackBar accepts only 1 to 10, so a factor above 1.0 or below 0.1 is held at the
        ' nearest end; 0.8 gives 8.
        TrackBar1.Value = Math.Max(TrackBar1.Minimum, Math.Min(TrackBar1.Maximum, CInt(wert_simplify * 10)))
        If msimplification > 0 Then
            Label2.Text = "Start Number of Polygons:   " + Str(nel_sim)
            Label5.Text = "Start Number of Nodes:   " + Str(neck_sim)
            Label3.Text = "New Number of Polygons: " + Str(nel)
            Label4.Text = "New Number of Nodes: " + Str(neck)
            ' The new count as a share of the old one, as shown after the run; the run sets
            ' nel_sim and neck_sim from non-zero counts.
            Label6.Text = "Difference: " + Str(nel_sim - nel) + " = " + Str(CInt((nel * 100) / nel_sim)) + " %"
            Label7.Text = "Difference: " + Str(neck_sim - neck) + " = " + Str(CInt((neck * 100) / neck_sim)) + " %"
        Else
            Label2.Text = "Start Number of Polygons:   " + Str(nel)
            Label5.Text = "Start Number of Nodes:   " + Str(neck)
            Label3.Text = "New Number of Polygons: 0"
            Label4.Text = "New Number of Nodes: 0"
            Label6.Text = "Difference: " + Str(nel_sim - nel) + " = " + Str((nel_sim * 100) / nel) + " %"
            Label7.Text = "Difference: " + Str(neck_sim - neck) + " = " + Str((neck_sim * 100) / neck) + " %"
        End If
    End Sub


    Public Sub meshsimplify_starten()
        Dim processA As Process
        Dim workdir As String
        Dim writeFile2 As IO.StreamWriter
        Dim fileExists2 As System.IO.FileInfo
        Dim writeFile4 As IO.StreamWriter
        Dim fileExists4 As System.IO.FileInfo
        Dim prozent_d1 As Integer
        Dim prozent_k1 As Integer

        ' The counts before the run are kept so the reloaded mesh can be compared with them.
        nel_sim = nel
        neck_sim = neck
        workdir = System.AppDomain.CurrentDomain.BaseDirectory
        ' Relative names below (file.obj, meshsim.exe, file4.txt, file2.obj) resolve against the
        ' meshlib folder, so the drive and folder must be switched first, and back at the end.
        ChDrive(Mid(workdir + "meshlib", 1, 1))
        ChDir(workdir + "meshlib")
        meansfile = "file.obj"
        ' The old export is removed before the new one is written.
        If Dir("file.obj") <> "" Then Kill("file.obj")
        Dim oDialog As New SaveFileDialog
        With oDialog
            'save the file
            fileExists2 = New System.IO.FileInfo(meansfile)
            writeFile2 = New System.IO.StreamWriter(meansfile)
            'Write some text into the file.
            writeFile2.WriteLine("# " + Str(neck) + "vertices, " + Str(nfla))
            Dim i As Integer
            ' Each node becomes a "v" line with three coordinates from din8, in order 1 to neck,
            ' so OBJ's 1-based face indices match the node numbers.
            For i = 1 To neck
                writeFile2.WriteLine("v " + Str(din8(i, 1)) + " " + Str(din8(i, 2)) + " " + Str(din8(i, 3)))
            Next
            Dim m As Integer
            ' Each face becomes an "f" line with the three node numbers held in kfl.
            For m = 1 To nfla
                writeFile2.WriteLine("f " + Str(kfl(m, 1)) + " " + Str(kfl(m, 2)) + " " + Str(kfl(m, 3)))
            Next
            ' Close the file
            writeFile2.Close()
            processA = New Process()
            If Dir("meshsim.exe") = "" Then
                MsgBox("MeshSimplify.exe is not installed!")
            Else
                With processA.StartInfo
                    .FileName = "meshsim.exe"
                    .UseShellExecute = True ' also open in separate window
                    .Verb = "open"
                    .WindowStyle = ProcessWindowStyle.Minimized
                End With
                ' The factor goes to the external program as a single line in file4.txt.
                If Dir("file4.txt") <> "" Then Kill("file4.txt")
                fileExists4 = New System.IO.FileInfo("file4.txt")
                writeFile4 = New System.IO.StreamWriter("file4.txt")
                writeFile4.WriteLine(Str(wert_simplify))
                writeFile4.Close()
                ' An older result is deleted first, so a run that writes nothing cannot reload
                ' stale geometry.
                If Dir("file2.obj") <> "" Then Kill("file2.obj")
                processA.Start()
                ' The wait lasts up to 1,000,000,000 ms, about 11.6 days; on timeout nothing is
                ' reloaded and the labels keep their old text.
                If processA.WaitForExit(1000000000) Then
                    datei_name = workdir + "meshlib\file2.obj"
                    sichern_.obj_einladen()
                    ' Example: 1000 polygons reduced to 800 gives prozent_d1 = 80, and Label6
                    ' shows "Difference: 200 = 80 %".
                    prozent_d1 = CInt((nel * 100) / nel_sim)
                    prozent_k1 = CInt((neck * 100) / neck_sim)
                    ' When the run starts from Button2, the counter is already at least 1, so this
                    ' branch is the one taken.
                    If msimplification > 0 Then
                        Label2.Text = "Old Number of Polygons:   " + Str(nel_sim)
                        Label5.Text = "Old Number of Nodes:   " + Str(neck_sim)
                        Label3.Text = "New Number of Polygons: " + Str(nel)
                        Label4.Text = "New Number of Nodes: " + Str(neck)
                        Label6.Text = "Difference: " + Str(nel_sim - nel) + " = " + Str(prozent_d1) + " %"
                        Label7.Text = "Difference: " + Str(neck_sim - neck) + " = " + Str(prozent_k1) + " %"
                    Else
                        Label2.Text = "Old Number of Polygons:   " + Str(nel)
                        Label5.Text = "Old Number of Nodes:   " + Str(neck)
                        Label3.Text = "New Number of Polygons: 0"
                        Label4.Text = "New Number of Nodes: 0"
                        Label6.Text = "Difference: " + Str(nel_sim - nel) + " = " + Str(prozent_d1) + " %"
                        Label7.Text = "Difference: " + Str(neck_sim - neck) + " = " + Str(prozent_k1) + " %"
                    End If
                End If
            End If
            processA.Dispose()
        End With
        ' Returning to the program folder keeps later relative paths from resolving inside
        ' meshlib.
        ChDir(workdir)
    End Sub

    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs)
        TextBox1.Text = "0.3"
    End Sub

    Private Sub RadioButton7_CheckedChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll
        ' The slider's steps 1 to 10 map to factors 0.1 to 1.0; for example, position 3 gives 0.3,
        ' which Str writes as " .3".
        wert_simplify = TrackBar1.Value / 10
        TextBox1.Text = Str(wert_simplify)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
