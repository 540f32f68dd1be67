Imports System.Globalization

''' <summary>
''' Stand-in for meakonxp.exe, the outside node checker that the viewer's Check bad Nodes >
''' Check Numbering (003 sauber.vb sauber_meanskon, with its check box set) starts from its
''' folder. It reads the job file pfames in the current folder (job 101, the model file, the
''' output file, element type, 10, tolerance, 0, 0, 0, as jobfile_meanskon writes them), reads
''' the model (MUP/FEM layout: $NGR, $EKN, $COOR), merges the nodes that lie within the
''' tolerance of an earlier node on every axis, numbers the nodes left 1..n, drops the elements
''' that collapse (two corners on one node), and writes the output in the same layout. It then
''' leaves means.yes in the current folder, or means.no when it cannot (no job, no model),
''' which sauber's timer reads.
''' </summary>
Module meakonxp

    Function Main() As Integer
        If File.Exists("means.yes") Then File.Delete("means.yes")
        If File.Exists("means.no") Then File.Delete("means.no")
        Try
            Dim job() As String = File.ReadAllLines("pfames")
            If Val(job(0)) <> 101 Then Throw New InvalidDataException("job " & Trim(job(0)) & " is not 101")
            pruefen(Trim(job(1).Replace(Chr(0), "")), Trim(job(2)), Val(job(5)))
            File.WriteAllText("means.yes", "")
            Return 0
        Catch ex As Exception
            Console.WriteLine("meakonxp: " & ex.Message)
            File.WriteAllText("means.no", ex.Message)
            Return 1
        End Try
    End Function

    Private Sub pruefen(eingabe As String, ausgabe As String, toleranz As Double)
        Dim zeilen() As String = File.ReadAllLines(eingabe)
        Dim gruppen As New List(Of String)
        Dim elemente As New List(Of Integer())
        Dim knoten As New List(Of Double())
        Dim i, n, nel As Integer

        i = 0
        Do While i < zeilen.Length
            Select Case zeilen(i)
                Case "$NGR"
                    nel = Val(Mid(zeilen(i + 1), InStr(zeilen(i + 1), "ELEMENTE:") + 10))
                    n = Val(Mid(zeilen(i + 2), InStr(zeilen(i + 2), "ELEMENTGRUPPEN:") + 15))
                    ' The two header lines and the group rows are taken over as they are.
                    For k As Integer = i + 3 To i + 4 + n
                        gruppen.Add(zeilen(k))
                    Next
                    i += 4 + n
                Case "$EKN"
                    For k As Integer = i + 3 To i + 2 + nel
                        elemente.Add(New Integer() {Val(Mid(zeilen(k), 7, 4)), Val(Mid(zeilen(k), 12, 6)), Val(Mid(zeilen(k), 19, 6)), Val(Mid(zeilen(k), 26, 6))})
                    Next
                    i += 2 + nel
                Case "$COOR"
                    n = Val(Mid(zeilen(i + 1), InStr(zeilen(i + 1), "GESAMTKNOTEN:") + 15))
                    Dim cad As Integer = Val(Mid(zeilen(i + 3), InStr(zeilen(i + 3), "CADKNOTEN:") + 12))
                    If cad > 0 Then n = cad
                    For k As Integer = i + 5 To i + 4 + n
                        knoten.Add(New Double() {Val(Mid(zeilen(k), 17, 14)), Val(Mid(zeilen(k), 32, 14)), Val(Mid(zeilen(k), 47, 14))})
                    Next
                    i += 4 + n
                Case "-ENDE-"
                    Exit Do
            End Select
            i += 1
        Loop
        If elemente.Count = 0 Or knoten.Count = 0 Then Throw New InvalidDataException("no model in " & eingabe)

        ' Each node either joins the first kept node within the tolerance (looked up in the
        ' neighbouring cubes of a grid of side toleranz) or is kept with the next number.
        Dim neu(knoten.Count) As Integer
        Dim behalten As New List(Of Double())
        Dim gitter As New Dictionary(Of String, List(Of Integer))
        Dim kante As Double = If(toleranz > 0, toleranz, 1)
        For k As Integer = 0 To knoten.Count - 1
            Dim p As Double() = knoten(k)
            Dim z(2) As Long
            For a As Integer = 0 To 2
                z(a) = CLng(Math.Floor(p(a) / kante))
            Next
            Dim treffer As Integer = 0
            For dx As Integer = -1 To 1
                For dy As Integer = -1 To 1
                    For dz As Integer = -1 To 1
                        Dim liste As List(Of Integer) = Nothing
                        If Not gitter.TryGetValue((z(0) + dx) & "," & (z(1) + dy) & "," & (z(2) + dz), liste) Then Continue For
                        For Each j As Integer In liste
                            Dim q As Double() = behalten(j - 1)
                            If Math.Abs(p(0) - q(0)) <= toleranz And Math.Abs(p(1) - q(1)) <= toleranz And Math.Abs(p(2) - q(2)) <= toleranz Then
                                If treffer = 0 Or j < treffer Then treffer = j
                            End If
                        Next
                    Next
                Next
            Next
            If treffer = 0 Then
                behalten.Add(p)
                treffer = behalten.Count
                Dim schluessel As String = z(0) & "," & z(1) & "," & z(2)
                If Not gitter.ContainsKey(schluessel) Then gitter.Add(schluessel, New List(Of Integer))
                gitter(schluessel).Add(treffer)
            End If
            neu(k + 1) = treffer
        Next

        Dim bleiben As New List(Of Integer())
        For Each e As Integer() In elemente
            Dim a As Integer = neu(e(1)), b As Integer = neu(e(2)), c As Integer = 0
            If e(3) > 0 Then c = neu(e(3))
            If a = b Then Continue For
            If c > 0 And (c = a Or c = b) Then Continue For
            bleiben.Add(New Integer() {e(0), a, b, c})
        Next

        Dim sw As New StreamWriter(ausgabe)
        sw.WriteLine("$NGR")
        sw.WriteLine("ANZAHL ELEMENTE:" & Str(bleiben.Count))
        sw.WriteLine("ANZAHL ELEMENTGRUPPEN:" & Str(gruppen.Count - 2))
        For Each g As String In gruppen
            sw.WriteLine(g)
        Next
        sw.WriteLine("$EKN")
        sw.WriteLine("    NR NGR    EK1    EK2    EK3")
        sw.WriteLine("-------------------------------")
        For k As Integer = 0 To bleiben.Count - 1
            Dim e As Integer() = bleiben(k)
            sw.WriteLine(CStr(k + 1).PadLeft(6) & CStr(e(0)).PadLeft(4) & " " & CStr(e(1)).PadLeft(6) & " " & CStr(e(2)).PadLeft(6) & " " & CStr(e(3)).PadLeft(6))
        Next
        sw.WriteLine("$COOR")
        sw.WriteLine("ANZAHL GESAMTKNOTEN: " & Str(behalten.Count))
        sw.WriteLine("ANZAHL ECKKNOTEN: " & Str(behalten.Count))
        sw.WriteLine("ANZAHL CADKNOTEN: " & Str(behalten.Count))
        sw.WriteLine("              NR              X              Y              Z")
        For k As Integer = 0 To behalten.Count - 1
            Dim p As Double() = behalten(k)
            sw.WriteLine(CStr(k + 1).PadLeft(16) & zahl(p(0)) & " " & zahl(p(1)) & " " & zahl(p(2)))
        Next
        sw.WriteLine("-ENDE-")
        sw.Close()
        Console.WriteLine("meakonxp: " & knoten.Count & " -> " & behalten.Count & " nodes, " & elemente.Count & " -> " & bleiben.Count & " elements")
    End Sub

    ' A coordinate in 14 columns with a period, as $COOR holds it.
    Private Function zahl(x As Double) As String
        Return x.ToString("0.0000000E+00", CultureInfo.InvariantCulture).PadLeft(14)
    End Function

End Module
