' Hands a CAD file to an external converter program, reads its result back, and exports the
' current triangle mesh as an ASCII STL file. steploader_starten writes setting1.dat for the
' converter, starts it, then waits for mup3.txt before calling datei_name_einladen to take the
' model file name from setting.dat and refresh the views. file_stl_erzeugen walks the face table
' and writes one facet, with a computed unit normal, for each face not marked -1. Each routine
' first switches the current drive and directory to the application base directory, because every
' file it touches is named relative to it.
Imports System.IO
Public Class stepinterface
    ''' <summary>
    ''' One Process object per instance; steploader_starten sets its StartInfo again before each
    ''' Start.
    ''' </summary>
    Dim proc As Process = New Process()

    ''' <summary>
    ''' ANSI entry point: the API writes the short path into the ByVal string buffer, so that string
    ''' must already be as long as the length passed.
    ''' </summary>
    Private Declare Function PInvokeGetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal strLongPath As String, ByVal strShortPath As String, ByVal intBufferLen As Int32) As Int32

    Public Function GetShortPathname(ByVal LongPathName As String) As String
        Dim LPath As Int32 ' length of string returned by GetShortPathName
        Dim strShortPathName As String = " "
        Dim strLongPathName As String
        ' Strips leading blanks: if the second character is a space, the first two characters go;
        ' then a single leading space goes.
        If Mid(LongPathName, 2, 1) = " " Then
            strLongPathName = LongPathName
            LongPathName = Mid$(strLongPathName, 3, Len(LongPathName))
        End If
        If Mid(LongPathName, 1, 1) = " " Then
            strLongPathName = LongPathName
            LongPathName = Mid$(strLongPathName, 2, Len(LongPathName))
        End If
        ' A zero-length buffer makes the API return the size needed, including the terminating
        ' null, or 0 on failure.
        LPath = PInvokeGetShortPathName(LongPathName, strShortPathName, 0)

        ' On failure the name falls back to "test.fem", with a buffer length of 8 for its eight
        ' characters.
        If LPath = 0 Then
            LongPathName = "test.fem"
            strShortPathName = "test.fem"
            LPath = 8
        Else
            ' The buffer holds LPath-1 spaces, one less than the size counting the terminating
            ' null.
            strShortPathName = Space(LPath - 1)
        End If

        LPath = PInvokeGetShortPathName(LongPathName, strShortPathName, LPath) 'This sets strShortpathName
        GetShortPathname = strShortPathName
    End Function


    Public Sub steploader_starten()
        Dim filesave20 As String
        Dim filebatch, verzeichnis1 As String
        Dim i As Integer
        Dim ad As String = System.AppDomain.CurrentDomain.BaseDirectory
        ' The first character of the base directory is its drive letter.
        ChDrive(Mid(ad, 1, 1))
        ChDir(ad)


        ' Stops with a message unless the converter executable is in the base directory.
        If Dir("StepViewer Converter.exe") <> "" Then
        Else
            MsgBox("StepViewer Converter is not installed!")
            Exit Sub
        End If

        filesave20 = Module1.datei_name
        verzeichnis1 = Module1.meansstruktur + "cad.mup"

        ' Spaces in both paths become "=" before they are written and passed, e.g. "C:\My
        ' Data\a.stp" becomes "C:\My=Data\a.stp".
        For i = 1 To Len(filesave20)
            If Mid(filesave20, i, 1) = " " Then
                Mid(filesave20, i, 1) = "="
            End If
        Next i

        For i = 1 To Len(verzeichnis1)
            If Mid(verzeichnis1, i, 1) = " " Then
                Mid(verzeichnis1, i, 1) = "="
            End If
        Next i

        ' Datei-Namen für CAD-Name sowie cad.mup
        filebatch = "setting1.dat"
        Dim fileinfo As FileInfo
        fileinfo = New FileInfo(filebatch)

        Dim writer As StreamWriter
        ' Fixed line order: registration code, file name, cad.mup path, "StepViewer.exe". The file
        ' is overwritten on each call.
        writer = New StreamWriter(filebatch)
        writer.WriteLine(Module1.registration_code)
        writer.WriteLine(filesave20)
        writer.WriteLine(verzeichnis1)
        writer.WriteLine("StepViewer.exe")
        writer.Close()

        With proc.StartInfo
            .FileName = "StepViewer Converter.exe"
            .UseShellExecute = True
            .Verb = "open"
            ' Each path is quoted: outside quotes Mono's argument parsing takes a backslash as escape.
            .Arguments = """" + filesave20 + """ """ + verzeichnis1 + """"
            .WindowStyle = ProcessWindowStyle.Normal
        End With
        proc.Start()

        ' Polls with no delay. The only exit is when mup3.txt appears, and it is deleted first so
        ' the next run does not find a leftover one.
        Do
            If Dir("mup3.txt") <> "" Then
                If Dir("mup3.txt") <> "" Then
                    Kill("mup3.txt")
                End If
                ' The file name is read before wert_2 is set and sichern_.einladen loads, and only
                ' then are the views refreshed.
                datei_name_einladen()
                wert_2 = 1
                sichern_.einladen()
                Form1.gesamtansicht_view()
                eg.Show()
                Form1.Render2()
                Exit Do
            End If
        Loop

    End Sub


    Public Sub datei_name_einladen()
        Dim ad As String = System.AppDomain.CurrentDomain.BaseDirectory
        Dim pos As Integer = 0
        ChDrive(Mid(ad, 1, 1))
        ChDir(ad)
        ' einladen 
        Dim str_name_datei As String
        str_name_datei = "setting.dat"

        'Einladen
        Dim reader As StreamReader
        ' Any error jumps to the empty label at the end, so datei_name keeps whatever value it
        ' held at that point.
        On Error GoTo fehler_einl_fem

        If Dir(str_name_datei) <> "" Then
            Dim fileinfo As FileInfo
            fileinfo = New FileInfo(str_name_datei)
            reader = New StreamReader(str_name_datei)
            ' Only the third line is kept. If the file is shorter, ReadLine returns Nothing and
            ' datei_name becomes Nothing.
            datei_name = reader.ReadLine
            datei_name = reader.ReadLine
            datei_name = reader.ReadLine
            reader.Close()
            Exit Sub
        End If
fehler_einl_fem:
    End Sub
    'end of subroutine-----------------------------------------

    Public Sub file_stl_erzeugen()
        Dim l5a, i, j, k, ke, i1, j1 As Integer
        Dim vektor1, vektor2 As Single
        Dim ad As String = System.AppDomain.CurrentDomain.BaseDirectory
        ChDrive(Mid(ad, 1, 1))
        ChDir(ad)
        ' meansfile is overwritten here and also names the solid in the header line.
        meansfile = meansstl + "file.stl"
        Dim fw As FileInfo = New FileInfo(meansfile)
        Dim sw As StreamWriter = New StreamWriter(meansfile)

        Dim nx, ny, nz As Single
        Dim len1 As Integer
        sw.WriteLine("solid " & meansfile)
        ' alle Dreiecke schreiben
        l5a = 0
        ' Faces 1 to nfla are visited; a face is skipped when in5(le(i),4) is -1, and l5a counts
        ' the facets written.
        For i = 1 To nfla
            k = le(i)
            If in5(k, 4) = -1 Then
                Continue For
            End If
            l5a += 1
            i1 = kfl(i, 1)
            j1 = kfl(i, 2)
            ke = kfl(i, 3)
            ' Edge a = P(i1) - P(j1) and edge b = P(j1) - P(ke); the xe_z/ye_z/ze_z offsets cancel
            ' in each difference.
            vektor1 = (din8(i1, 1) + xe_z - (din8(j1, 1) + xe_z))
            vektor2 = (din8(i1, 2) + ye_z - (din8(j1, 2) + ye_z))
            Dim vektor3, vektor4 As Single
            vektor3 = (din8(i1, 3) + ze_z - (din8(j1, 3) + ze_z))
            vektor4 = (din8(j1, 1) + xe_z - (din8(ke, 1) + xe_z))
            Dim vektor5, vektor6 As Single
            vektor5 = (din8(j1, 2) + ye_z - (din8(ke, 2) + ye_z))
            vektor6 = (din8(j1, 3) + ze_z - (din8(ke, 3) + ze_z))

            Dim veknorm(3) As Object
            Dim veknorm2(3) As Object

            veknorm(1) = vektor1
            veknorm(2) = vektor2
            veknorm(3) = vektor3
            veknorm2(1) = vektor4
            veknorm2(2) = vektor5
            veknorm2(3) = vektor6

            Dim vectorres(3) As Single
            ' Cross product a × b. For P(i1)=(0,0,0), P(j1)=(1,0,0), P(ke)=(1,1,0): a=(-1,0,0),
            ' b=(0,-1,0), giving (0,0,1).
            vectorres(1) = veknorm(2) * veknorm2(3) - veknorm(3) * veknorm2(2)
            vectorres(2) = veknorm(3) * veknorm2(1) - veknorm(1) * veknorm2(3)
            vectorres(3) = veknorm(1) * veknorm2(2) - veknorm(2) * veknorm2(1)
            Dim vj As Single = 0
            vj = vectorres(1) * vectorres(1) + vectorres(2) * vectorres(2) + vectorres(3) * vectorres(3)
            vj = Math.Sqrt(vj)
            ' A degenerate triangle gives a zero vector; dividing by 1 instead writes a (0,0,0)
            ' normal rather than NaN.
            If vj = 0 Then vj = 1

            'Einheitsvektoren für Bezugsebene
            nx = vectorres(1) / vj
            ny = vectorres(2) / vj
            nz = vectorres(3) / vj

            Dim nx_str1 As String

            ' Each value is written in the form 1.000000e+000. The loop below turns commas from
            ' locales with a decimal comma into dots.
            nx_str1 = String.Format("{0} {1:0.000000e+000} {2:0.000000e+000} {3:0.000000e+000}", _
                    "  facet normal", nx, ny, nz)

            len1 = Len(nx_str1)
            For j = 1 To len1
                If Mid(nx_str1, j, 1) = "," Then
                    Mid(nx_str1, j, 1) = "."
                End If
            Next j

            sw.WriteLine(nx_str1)
            sw.WriteLine("    outer loop")

            ' Vertices are written with the offsets added, in the order i1, j1, ke that the normal
            ' was computed from.
            nx = din8(i1, 1) + xe_z
            ny = din8(i1, 2) + ye_z
            nz = din8(i1, 3) + ze_z
            nx_str1 = String.Format("{0} {1:0.000000e+000} {2:0.000000e+000} {3:0.000000e+000}", _
                    "      vertex  ", nx, ny, nz)

            len1 = Len(nx_str1)
            For j = 1 To len1
                If Mid(nx_str1, j, 1) = "," Then
                    Mid(nx_str1, j, 1) = "."
                End If
            Next j

            sw.WriteLine(nx_str1)

            nx = din8(j1, 1) + xe_z
            ny = din8(j1, 2) + ye_z
            nz = din8(j1, 3) + ze_z
            nx_str1 = String.Format("{0} {1:0.000000e+000} {2:0.000000e+000} {3:0.000000e+000}", _
                    "      vertex  ", nx, ny, nz)

            len1 = Len(nx_str1)
            For j = 1 To len1
                If Mid(nx_str1, j, 1) = "," Then
                    Mid(nx_str1, j, 1) = "."
                End If
            Next j

            sw.WriteLine(nx_str1)

            nx = din8(ke, 1) + xe_z
            ny = din8(ke, 2) + ye_z
            nz = din8(ke, 3) + ze_z
            nx_str1 = String.Format("{0} {1:0.000000e+000} {2:0.000000e+000} {3:0.000000e+000}", _
                    "      vertex  ", nx, ny, nz)

            len1 = Len(nx_str1)
            For j = 1 To len1
                If Mid(nx_str1, j, 1) = "," Then
                    Mid(nx_str1, j, 1) = "."
                End If
            Next j

            sw.WriteLine(nx_str1)
            sw.WriteLine("    endloop")
            sw.WriteLine("  endfacet")
        Next i
        sw.WriteLine("endsolid")

        sw.Close()
        ' The triangle count is shown only when wert is 5, and wert is reset to 0 after every
        ' export.
        If wert = 5 Then MsgBox("STL-Export erfolgreich: Triangles= " & Str(l5a))
        wert = 0
    End Sub
    'end of subroutine-----------------------------------------
    Private Sub stepinterface_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
