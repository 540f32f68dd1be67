Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Stand-in for kmus.exe, the outside CAD kernel that does step 1 of the converter (002 Form3):
''' a STEP file to file.txt. It reads only explicit polygon geometry: faces bounded by POLY_LOOPs of
''' CARTESIAN_POINTs (as in a faceted B-rep), with the COLOUR_RGB of a style on the face or on what
''' holds it. Each polygon is fanned into triangles, written one a line:
''' x1 y1 z1 x2 y2 z2 x3 y3 z3 r g b (colour 0-255). Other face geometry is reported as not supported.
''' Usage: kmus.exe input.stp file.txt [precision]; the precision is for curved geometry, which the
''' stand-in does not tessellate. Exit code 0 when triangles were written.
''' </summary>
Module kmus

    ' Entity #id: its type and its parameter text.
    Private typ As New Dictionary(Of Integer, String)
    Private para As New Dictionary(Of Integer, String)

    Function Main(args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: kmus.exe input.stp file.txt [precision]")
            Return 1
        End If
        Dim text As String
        Try
            text = File.ReadAllText(args(0))
        Catch ex As IOException
            Console.WriteLine("kmus: cannot read " & args(0) & ": " & ex.Message)
            Return 1
        End Try
        Dim daten As Integer = text.IndexOf("DATA;")
        If daten < 0 Then
            Console.WriteLine("kmus: no DATA section in " & args(0))
            Return 2
        End If

        ' Entities "#12=TYPE(...);" (strings may hold ';'). Complex entities "#12=(A()B());" are skipped.
        For Each m As Match In Regex.Matches(text.Substring(daten), "#(\d+)\s*=\s*([A-Z0-9_]+)\s*\(((?:'[^']*'|[^;'])*)\)\s*;")
            typ(CInt(m.Groups(1).Value)) = m.Groups(2).Value
            para(CInt(m.Groups(1).Value)) = m.Groups(3).Value
        Next

        ' Colours of styled items: a style on a face wins over one on what holds the face.
        Dim farbe As New Dictionary(Of Integer, Integer())
        For durchgang As Integer = 1 To 2
            For Each id As Integer In typ.Keys
                If typ(id) <> "STYLED_ITEM" And typ(id) <> "OVER_RIDING_STYLED_ITEM" Then Continue For
                Dim r() As Integer = refs(id)
                If r.Length < 2 Then Continue For
                Dim item As Integer = r(r.Length - 1)
                If typ(item).EndsWith("FACE") <> (durchgang = 2) Then Continue For
                Dim c() As Integer = colour_suchen(id, New HashSet(Of Integer))
                If c Is Nothing Then Continue For
                For Each f As Integer In faces_unter(item, New HashSet(Of Integer))
                    farbe(f) = c
                Next
            Next
        Next

        Dim sw As New StreamWriter(args(1))
        Dim dreiecke, nicht As Integer
        Dim nicht_typen As New SortedSet(Of String)
        For Each id As Integer In typ.Keys
            If Not typ(id).EndsWith("FACE") Or typ(id) = "ORIENTED_FACE" Then Continue For
            Dim c() As Integer = Nothing
            If Not farbe.TryGetValue(id, c) Then c = New Integer() {192, 192, 192}
            Dim schleifen As New List(Of List(Of Double()))
            Dim geht As Boolean = True
            For Each b As Integer In refs(id)
                If typ(b) <> "FACE_BOUND" And typ(b) <> "FACE_OUTER_BOUND" Then Continue For
                Dim l As Integer = refs(b)(0)
                If typ(l) <> "POLY_LOOP" Then
                    geht = False
                    nicht_typen.Add(typ(l))
                    Continue For
                End If
                Dim punkte As New List(Of Double())
                For Each p As Integer In refs(l)
                    Dim z() As String = para(p).Substring(para(p).IndexOf("("c) + 1).TrimEnd(")"c, " "c).Split(","c)
                    punkte.Add(New Double() {zahl(z(0)), zahl(z(1)), zahl(z(2))})
                Next
                If para(b).Contains(".F.") Then punkte.Reverse()
                schleifen.Add(punkte)
            Next
            If schleifen.Count > 1 Then
                geht = False
                nicht_typen.Add("face with inner bounds")
            End If
            If Not geht Or schleifen.Count = 0 Then
                nicht = nicht + 1
                Continue For
            End If
            Dim q As List(Of Double()) = schleifen(0)
            For i As Integer = 1 To q.Count - 2
                sw.WriteLine(ecke(q(0)) & " " & ecke(q(i)) & " " & ecke(q(i + 1)) & " " & c(0) & " " & c(1) & " " & c(2))
                dreiecke = dreiecke + 1
            Next
        Next
        sw.Close()

        Console.WriteLine("kmus: " & dreiecke & " triangles written to " & args(1))
        If nicht > 0 Then Console.WriteLine("kmus: " & nicht & " faces not supported (" & String.Join(", ", nicht_typen) & ")")
        If dreiecke = 0 Then
            Console.WriteLine("kmus: no supported geometry (faceted faces of POLY_LOOPs) in " & args(0))
            Return 2
        End If
        Return 0
    End Function

    ' The entities an entity names, in order (not those inside strings).
    Private Function refs(id As Integer) As Integer()
        Dim l As New List(Of Integer)
        For Each m As Match In Regex.Matches(Regex.Replace(para(id), "'[^']*'", ""), "#(\d+)")
            If typ.ContainsKey(CInt(m.Groups(1).Value)) Then l.Add(CInt(m.Groups(1).Value))
        Next
        Return l.ToArray()
    End Function

    ' The first COLOUR_RGB below a style (the styled item itself, the last reference, is not followed).
    Private Function colour_suchen(id As Integer, gesehen As HashSet(Of Integer)) As Integer()
        If Not gesehen.Add(id) Then Return Nothing
        If typ(id) = "COLOUR_RGB" Then
            Dim z() As String = para(id).Split(","c)
            Return New Integer() {CInt(zahl(z(1)) * 255), CInt(zahl(z(2)) * 255), CInt(zahl(z(3)) * 255)}
        End If
        Dim r() As Integer = refs(id)
        Dim n As Integer = r.Length
        If typ(id).EndsWith("STYLED_ITEM") Then n = n - 1
        For i As Integer = 0 To n - 1
            Dim c() As Integer = colour_suchen(r(i), gesehen)
            If c IsNot Nothing Then Return c
        Next
        Return Nothing
    End Function

    ' The faces an item holds (the item itself when it is a face).
    Private Function faces_unter(id As Integer, gesehen As HashSet(Of Integer)) As List(Of Integer)
        Dim l As New List(Of Integer)
        If Not gesehen.Add(id) Then Return l
        If typ(id).EndsWith("FACE") And typ(id) <> "ORIENTED_FACE" Then
            l.Add(id)
            Return l
        End If
        If typ(id).EndsWith("LOOP") Or typ(id).EndsWith("POINT") Then Return l
        For Each r As Integer In refs(id)
            l.AddRange(faces_unter(r, gesehen))
        Next
        Return l
    End Function

    Private Function zahl(s As String) As Double
        Return Double.Parse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture)
    End Function

    Private Function ecke(p As Double()) As String
        Return p(0).ToString("R", CultureInfo.InvariantCulture) & " " & p(1).ToString("R", CultureInfo.InvariantCulture) & " " & p(2).ToString("R", CultureInfo.InvariantCulture)
    End Function

End Module
