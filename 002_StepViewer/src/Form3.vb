Imports System.IO
Imports System.Globalization

''' <summary>
''' The converter's main window. The conversion has two steps: step 1, the STEP file
''' (cad_file_input) to file.txt in the program folder, is the work of the CAD kernel kmus.exe
''' beside the program; step 2 turns file.txt (one triangle a line: x1 y1 z1 x2 y2 z2 x3 y3 z3 r g b)
''' into the format chosen in Setting (converter_filter) at cad_file_output.
''' </summary>
Public Class Form3

    Private Sub Form3_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        TextBox2.Text = cad_file_input
        TextBox1.Text = cad_file_output
    End Sub

    ''' <summary>
    ''' Started by a caller (wert55 = 1, the viewer's STEP import): it converts to MUP without a
    ''' click. mup3.txt in the program folder then tells the caller that the output is written and
    ''' closed (also after an error, since the caller waits for it), and the program ends.
    ''' </summary>
    Private Sub Form3_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        If wert55 <> 1 Then Exit Sub
        Call umwandeln()
        Dim sw As New StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "mup3.txt")
        sw.Close()
        End
    End Sub

    ''' <summary>
    ''' Form4 is only hidden, so closing the main window ends the program.
    ''' </summary>
    Private Sub Form3_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        End
    End Sub

    ' Chooses the STEP file.
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim obj As New OpenFileDialog
        With obj
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "STEP (*.STP;*.STEP)|*.STP;*.STEP;*.stp;*.step|Alle Files (*.*)|*.*"
        End With
        If obj.ShowDialog() = DialogResult.OK Then
            cad_file_input = obj.FileName
            TextBox2.Text = obj.FileName
            Form4.activate_sichern()
        End If
        obj = Nothing
    End Sub

    ' Setting
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Form5.Show()
    End Sub

    ''' <summary>
    ''' Converts, then opens the output with the program at pfadname_viewer when that file exists.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        cad_file_input = TextBox2.Text
        cad_file_output = TextBox1.Text
        If Not umwandeln() Then Exit Sub
        If File.Exists(pfadname_viewer) Then
            Process.Start(pfadname_viewer, """" & cad_file_output & """")
        End If
    End Sub

    ''' <summary>
    ''' Step 1 (skipped when Setting says "only convert file.txt", infobox = 2), then step 2. A
    ''' caller always gets MUP. Without a format chosen in Setting, the ending of the output decides,
    ''' as in Form5_Load. Label3 shows what was written; infobox = 1 shows it in laufzeit_infos too.
    ''' </summary>
    Public Function umwandeln() As Boolean
        Dim pfad, datei_txt, info As String
        Dim filter As Integer
        pfad = System.AppDomain.CurrentDomain.BaseDirectory
        datei_txt = pfad & "file.txt"
        info = ""

        filter = converter_filter
        If wert55 = 1 Then filter = 1
        If filter = 0 Then
            Select Case UCase(Microsoft.VisualBasic.Right(cad_file_output, 1))
                Case "J" : filter = 2
                Case "L" : filter = 3
                Case "F" : filter = 5
                Case Else : filter = 1
            End Select
        End If
        Label3.Text = ""

        On Error GoTo fehler
        If infobox <> 2 Then
            ' Schritt 1: kmus.exe aufrufen (STEP file, file.txt, precision).
            If Dir(datei_txt) <> "" Then Kill(datei_txt)
            Dim proc As New Process
            With proc.StartInfo
                .FileName = pfad & "kmus.exe"
                .Arguments = """" & cad_file_input & """ """ & datei_txt & """ " & step_presicion
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardOutput = True
            End With
            proc.Start()
            info = proc.StandardOutput.ReadToEnd()
            proc.WaitForExit()
            If proc.ExitCode <> 0 Or Dir(datei_txt) = "" Then
                MsgBox("kmus.exe could not convert " & cad_file_input & ": " & info)
                Return False
            End If
        End If

        ' Schritt 2: file.txt in the chosen format.
        info = info & file_txt_umwandeln(datei_txt, cad_file_output, filter)
        Label3.Text = info
        If infobox = 1 Then
            laufzeit_infos.TextBox1.Text = info
            laufzeit_infos.Show()
        End If
        Return True

fehler:
        MsgBox("Error converting " & cad_file_input & " to " & cad_file_output & ": " & Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' Reads file.txt and writes it to ausgabe: 1 MUP (one SHEL3 group per colour), 2 OBJ (a group
    ''' per colour), 3 ASCII STL, 5 DXF (3DFACEs, a layer per colour; colours closer than
    ''' toleranz_farben_dxf share one). Equal corners become one node. Returns the counts.
    ''' </summary>
    Public Function file_txt_umwandeln(datei_txt As String, ausgabe As String, filter As Integer) As String
        Dim knoten As New Dictionary(Of String, Integer)
        Dim kx As New List(Of Double)
        Dim ky As New List(Of Double)
        Dim kz As New List(Of Double)
        Dim dreiecke As New List(Of Integer())  ' node 1..3 (1-based), colour group (1-based)
        Dim farben As New List(Of Integer())    ' r, g, b of each group
        Dim w() As String
        Dim schluessel As String
        Dim i, j, n, g As Integer
        Dim toleranz As Double = 0
        If filter = 5 Then toleranz = toleranz_farben_dxf * 255

        For Each zeile As String In File.ReadAllLines(datei_txt)
            w = zeile.Split(New Char() {" "c, Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
            If w.Length < 12 Then Continue For
            Dim d(3) As Integer
            For j = 0 To 2
                schluessel = w(3 * j) & " " & w(3 * j + 1) & " " & w(3 * j + 2)
                If Not knoten.TryGetValue(schluessel, n) Then
                    kx.Add(Val(w(3 * j)))
                    ky.Add(Val(w(3 * j + 1)))
                    kz.Add(Val(w(3 * j + 2)))
                    n = kx.Count
                    knoten.Add(schluessel, n)
                End If
                d(j) = n
            Next j
            g = 0
            For i = 0 To farben.Count - 1
                If Math.Abs(farben(i)(0) - Val(w(9))) <= toleranz And Math.Abs(farben(i)(1) - Val(w(10))) <= toleranz _
                    And Math.Abs(farben(i)(2) - Val(w(11))) <= toleranz Then
                    g = i + 1
                    Exit For
                End If
            Next i
            If g = 0 Then
                farben.Add(New Integer() {Val(w(9)), Val(w(10)), Val(w(11))})
                g = farben.Count
            End If
            d(3) = g
            dreiecke.Add(d)
        Next

        Dim sw As StreamWriter
        Try
            sw = New StreamWriter(ausgabe)
        Catch ex As DirectoryNotFoundException
            ' A missing output folder (as Converter\MUP beside the program on a first run) is made.
            Directory.CreateDirectory(Path.GetDirectoryName(ausgabe.Replace("\"c, Path.DirectorySeparatorChar)))
            sw = New StreamWriter(ausgabe)
        End Try
        Select Case filter
            Case 2
                sw.WriteLine("# StepViewer Converter: " & kx.Count & " vertices, " & dreiecke.Count & " faces")
                For i = 0 To kx.Count - 1
                    sw.WriteLine("v " & zahl(kx(i)) & " " & zahl(ky(i)) & " " & zahl(kz(i)))
                Next i
                For g = 1 To farben.Count
                    sw.WriteLine("g farbe_" & farben(g - 1)(0) & "_" & farben(g - 1)(1) & "_" & farben(g - 1)(2))
                    For Each d As Integer() In dreiecke
                        If d(3) = g Then sw.WriteLine("f " & d(0) & " " & d(1) & " " & d(2))
                    Next
                Next g
            Case 3
                Dim ux, uy, uz, vx, vy, vz, nx, ny, nz, l As Double
                sw.WriteLine("solid CAD")
                For Each d As Integer() In dreiecke
                    ux = kx(d(1) - 1) - kx(d(0) - 1) : uy = ky(d(1) - 1) - ky(d(0) - 1) : uz = kz(d(1) - 1) - kz(d(0) - 1)
                    vx = kx(d(2) - 1) - kx(d(0) - 1) : vy = ky(d(2) - 1) - ky(d(0) - 1) : vz = kz(d(2) - 1) - kz(d(0) - 1)
                    nx = uy * vz - uz * vy : ny = uz * vx - ux * vz : nz = ux * vy - uy * vx
                    l = Math.Sqrt(nx * nx + ny * ny + nz * nz)
                    If l > 0 Then nx = nx / l : ny = ny / l : nz = nz / l
                    sw.WriteLine("  facet normal " & zahl_e(nx) & " " & zahl_e(ny) & " " & zahl_e(nz))
                    sw.WriteLine("    outer loop")
                    For j = 0 To 2
                        sw.WriteLine("      vertex " & zahl_e(kx(d(j) - 1)) & " " & zahl_e(ky(d(j) - 1)) & " " & zahl_e(kz(d(j) - 1)))
                    Next j
                    sw.WriteLine("    endloop")
                    sw.WriteLine("  endfacet")
                Next
                sw.WriteLine("endsolid CAD")
            Case 5
                dxf(sw, "  0", "SECTION", "  2", "TABLES")
                dxf(sw, "  0", "TABLE", "  2", "LAYER", " 70", farben.Count)
                For g = 1 To farben.Count
                    dxf(sw, "  0", "LAYER", "  2", dxf_layer(farben(g - 1)), " 70", "0", " 62", "7", "  6", "CONTINUOUS")
                Next g
                dxf(sw, "  0", "ENDTAB", "  0", "ENDSEC")
                dxf(sw, "  0", "SECTION", "  2", "ENTITIES")
                For Each d As Integer() In dreiecke
                    dxf(sw, "  0", "3DFACE", "  8", dxf_layer(farben(d(3) - 1)))
                    ' The fourth corner repeats the third.
                    For j = 0 To 3
                        n = d(Math.Min(j, 2)) - 1
                        dxf(sw, " 1" & j, zahl(kx(n)), " 2" & j, zahl(ky(n)), " 3" & j, zahl(kz(n)))
                    Next j
                Next
                dxf(sw, "  0", "ENDSEC", "  0", "EOF")
            Case Else
                ' MUP in the layout the viewer reads (001 MUPReader): $NGR, $EKN, $COOR, -ENDE-.
                sw.WriteLine("$NGR")
                sw.WriteLine("ANZAHL ELEMENTE:" & Str(dreiecke.Count))
                sw.WriteLine("ANZAHL ELEMENTGRUPPEN:" & Str(farben.Count))
                sw.WriteLine("    NR   DOF   NEK SICHT  TYP          MATERIAL            FARBE")
                sw.WriteLine(New String("-"c, 71))
                For g = 1 To farben.Count
                    sw.WriteLine(CStr(g).PadLeft(6) & "6".PadLeft(6) & "3".PadLeft(6) & "1".PadLeft(5) & "SHEL3".PadRight(8) & Space(5) _
                        & "ISOTROP".PadRight(16) & Space(4) & CStr(farben(g - 1)(0) * 65536 + farben(g - 1)(1) * 256 + farben(g - 1)(2)).PadLeft(15))
                Next g
                sw.WriteLine("$EKN")
                sw.WriteLine("    NR NGR    EK1    EK2    EK3")
                sw.WriteLine(New String("-"c, 31))
                ' The rows of a group must follow each other.
                i = 0
                For g = 1 To farben.Count
                    For Each d As Integer() In dreiecke
                        If d(3) <> g Then Continue For
                        i = i + 1
                        sw.WriteLine(CStr(i).PadLeft(6) & CStr(g).PadLeft(4) & " " & CStr(d(0)).PadLeft(6) & " " & CStr(d(1)).PadLeft(6) & " " & CStr(d(2)).PadLeft(6))
                    Next
                Next g
                sw.WriteLine("$COOR")
                sw.WriteLine("ANZAHL GESAMTKNOTEN: " & Str(kx.Count))
                sw.WriteLine("ANZAHL ECKKNOTEN: " & Str(kx.Count))
                sw.WriteLine("ANZAHL CADKNOTEN: " & Str(kx.Count))
                sw.WriteLine("              NR              X              Y              Z")
                For i = 0 To kx.Count - 1
                    sw.WriteLine(CStr(i + 1).PadLeft(16) & zahl_e(kx(i)).PadLeft(14) & " " & zahl_e(ky(i)).PadLeft(14) & " " & zahl_e(kz(i)).PadLeft(14))
                Next i
                sw.WriteLine("-ENDE-")
        End Select
        sw.Close()

        Return dreiecke.Count & " triangles, " & kx.Count & " nodes, " & farben.Count & " colours written to " & ausgabe
    End Function

    Private Function zahl(x As Double) As String
        Return x.ToString(CultureInfo.InvariantCulture)
    End Function

    Private Function zahl_e(x As Double) As String
        Return x.ToString("0.0000000E+00", CultureInfo.InvariantCulture)
    End Function

    ' Writes DXF lines (group code, value, ...) in one WriteLine, joined by vbCrLf.
    Private Sub dxf(sw As StreamWriter, ParamArray zeilen() As String)
        sw.WriteLine(Join(zeilen, vbCrLf))
    End Sub

    Private Function dxf_layer(farbe As Integer()) As String
        Return "FARBE_" & farbe(0) & "_" & farbe(1) & "_" & farbe(2)
    End Function

End Class
