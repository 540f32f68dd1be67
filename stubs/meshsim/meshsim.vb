Imports System.Globalization

''' <summary>
''' Stand-in for meshlib\meshsim.exe, the outside mesh simplifier that the viewer's
''' Face-Reducer > MeshSimplify (003 meshsimplify.vb) starts from its meshlib folder. It reads
''' file.obj (v x y z / f a b c lines) and the factor in file4.txt from its own folder and writes
''' file2.obj with about factor times as many triangles, by vertex clustering: the nodes are put
''' in a grid of cubes, each cube's nodes become one node at their mean, triangles that lose a
''' corner that way (or repeat another) are dropped. The cube size is searched so the count
''' comes closest to the target. Exit code 0 when file2.obj was written.
''' </summary>
Module meshsim

    Private punkte As New List(Of Double())
    Private dreiecke As New List(Of Integer())
    Private minimum(2) As Double

    Function Main() As Integer
        Dim ordner As String = AppDomain.CurrentDomain.BaseDirectory
        Dim faktor As Double
        If Not File.Exists(Path.Combine(ordner, "file.obj")) Or Not File.Exists(Path.Combine(ordner, "file4.txt")) Then
            Console.WriteLine("meshsim: file.obj or file4.txt missing in " & ordner)
            Return 1
        End If
        faktor = Val(File.ReadAllText(Path.Combine(ordner, "file4.txt")))

        For Each zeile As String In File.ReadAllLines(Path.Combine(ordner, "file.obj"))
            Dim t() As String = zeile.Split(New Char() {" "c, Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
            If t.Length = 0 Then Continue For
            If t(0) = "v" Then punkte.Add(New Double() {Val(t(1)), Val(t(2)), Val(t(3))})
            If t(0) = "f" Then
                ' A polygon becomes a fan of triangles; "a/b/c" gives the vertex a (1-based).
                For j As Integer = 3 To t.Length - 1
                    dreiecke.Add(New Integer() {CInt(Val(t(1))) - 1, CInt(Val(t(j - 1))) - 1, CInt(Val(t(j))) - 1})
                Next
            End If
        Next
        If punkte.Count = 0 Or dreiecke.Count = 0 Then
            Console.WriteLine("meshsim: no mesh in file.obj")
            Return 2
        End If

        Dim ziel As Integer = CInt(faktor * dreiecke.Count)
        Dim beste_p As List(Of Double()) = punkte
        Dim beste_d As List(Of Integer()) = dreiecke
        If faktor < 1 Then
            ' Cubes per longest side: from 1 (everything in one cube) to 2^20.
            Dim lang As Double = 0
            For k As Integer = 0 To 2
                Dim mn As Double = Double.MaxValue, mx As Double = Double.MinValue
                For Each p As Double() In punkte
                    mn = Math.Min(mn, p(k))
                    mx = Math.Max(mx, p(k))
                Next
                minimum(k) = mn
                lang = Math.Max(lang, mx - mn)
            Next
            If lang = 0 Then lang = 1
            Dim unten As Integer = 1, oben As Integer = 1 << 20
            Dim abstand As Integer = Integer.MaxValue
            Do While unten <= oben
                Dim n As Integer = unten + (oben - unten) \ 2
                Dim np As New List(Of Double()), nd As New List(Of Integer())
                clustern(lang / n, np, nd)
                If nd.Count < dreiecke.Count And Math.Abs(nd.Count - ziel) < abstand Then
                    abstand = Math.Abs(nd.Count - ziel)
                    beste_p = np
                    beste_d = nd
                End If
                If nd.Count < ziel Then unten = n + 1 Else oben = n - 1
            Loop
        End If

        Dim sw As New StreamWriter(Path.Combine(ordner, "file2.obj"))
        sw.WriteLine("# " & beste_p.Count & " vertices, " & beste_d.Count & " triangles")
        For Each p As Double() In beste_p
            sw.WriteLine("v " & zahl(p(0)) & " " & zahl(p(1)) & " " & zahl(p(2)))
        Next
        For Each d As Integer() In beste_d
            sw.WriteLine("f " & (d(0) + 1) & " " & (d(1) + 1) & " " & (d(2) + 1))
        Next
        sw.Close()
        Console.WriteLine("meshsim: " & dreiecke.Count & " -> " & beste_d.Count & " triangles")
        Return 0
    End Function

    ' Clusters the nodes in cubes of side kante: np gets the used clusters' mean points, nd the
    ' triangles that keep three different corners (each once).
    Private Sub clustern(kante As Double, np As List(Of Double()), nd As List(Of Integer()))
        Dim zelle As New Dictionary(Of Long, Integer)
        Dim summe As New List(Of Double())
        Dim neu(punkte.Count - 1) As Integer
        For i As Integer = 0 To punkte.Count - 1
            Dim p As Double() = punkte(i)
            Dim s As Long = CLng(Math.Floor((p(0) - minimum(0)) / kante)) And &H1FFFFFL
            s = s Or ((CLng(Math.Floor((p(1) - minimum(1)) / kante)) And &H1FFFFFL) << 21)
            s = s Or ((CLng(Math.Floor((p(2) - minimum(2)) / kante)) And &H1FFFFFL) << 42)
            Dim c As Integer
            If Not zelle.TryGetValue(s, c) Then
                c = summe.Count
                zelle.Add(s, c)
                summe.Add(New Double() {0, 0, 0, 0})
            End If
            summe(c)(0) += p(0) : summe(c)(1) += p(1) : summe(c)(2) += p(2) : summe(c)(3) += 1
            neu(i) = c
        Next

        ' Only clusters that a kept triangle uses become nodes, numbered in order of use.
        Dim nummer As New Dictionary(Of Integer, Integer)
        Dim gesehen As New HashSet(Of String)
        For Each d As Integer() In dreiecke
            Dim a As Integer = neu(d(0)), b As Integer = neu(d(1)), c As Integer = neu(d(2))
            If a = b Or b = c Or c = a Then Continue For
            Dim sortiert() As Integer = {a, b, c}
            Array.Sort(sortiert)
            If Not gesehen.Add(sortiert(0) & " " & sortiert(1) & " " & sortiert(2)) Then Continue For
            Dim e(2) As Integer
            Dim k As Integer = 0
            For Each x As Integer In New Integer() {a, b, c}
                If Not nummer.ContainsKey(x) Then
                    nummer.Add(x, np.Count)
                    Dim m As Double() = summe(x)
                    np.Add(New Double() {m(0) / m(3), m(1) / m(3), m(2) / m(3)})
                End If
                e(k) = nummer(x)
                k += 1
            Next
            nd.Add(e)
        Next
    End Sub

    Private Function zahl(x As Double) As String
        Return x.ToString("R", CultureInfo.InvariantCulture)
    End Function

End Module
