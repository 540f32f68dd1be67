''' <summary>
''' Collects from a mesh of triangles the edges that lie on its border or where two neighbouring
''' triangles meet at a clear angle. One of the nfla_fuer_2d_elemente methods first fills the shared
''' face table kfl and the count nfla from the element table in7. kanten_bestimmen then gives every
''' face three edge records, sorts them as text so that an edge shared by two faces lands on
''' adjacent rows, and passes them to fla_search2c. fla_search2c tests each adjacent pair with
''' ebenengleichung, which caches plane coefficients per face in aba, marks coplanar shared edges by
''' negating node numbers in kfl, and writes the remaining edges to in7ka with their count in nelka.
''' The shared variable wert carries results between these methods, and kanten_bestimmen strips the
''' sign marks again before calling Me.Close.
''' </summary>
Public Class hidden_line

    ''' <summary>
    ''' Plane coefficients per face number: columns 1 to 3 hold the unnormalised normal and column 4
    ''' its dot product with the first corner. A zero in column 1 means the face has not been
    ''' computed yet.
    ''' </summary>
    Private aba(neck, 4) As Single
    Dim gbalken As Integer = 0

    ''' <summary>
    ''' Before sorting, each entry holds the sum of an edge's two node numbers. After sorting, it
    ''' holds the edge number (3f-2 to 3f for face f) in the same order as the sorted strings.
    ''' </summary>
    Private in7d(neck) As Integer
    ' -----------------------------------------------------------------------------------
    Public Sub nfla_fuer_2d_elemente_neu2()
        Dim ea As Integer
        Dim a, b, c, d As Integer
        ea = 0
        nfla = 0
        For a = 1 To nel
            If in5(le(a), 4) = -1 Then GoTo 1000
            If in7(a, 1) = in7(a, 2) Then GoTo 1000
            If in5(le(a), 3) >= 70 Then GoTo 1000
            If in5(le(a), 3) < 20 Then GoTo 1000
            nfla = nfla + 1
            kfl(nfla, 5) = a
            If (in5(le(a), 2) = 3) Then
                kfl(nfla, 1) = in7(a, 1)
                kfl(nfla, 2) = in7(a, 2)
                kfl(nfla, 3) = in7(a, 3)
                kfl(nfla, 4) = 0
            End If
            ' A four-node element 1-2-3-4 becomes the triangles (1,2,3) and (1,3,4); column 4
            ' keeps the node each triangle leaves out, here 4 and 2.
            If (in5(le(a), 2) = 4) Then
                kfl(nfla, 1) = in7(a, 1)
                kfl(nfla, 2) = in7(a, 2)
                kfl(nfla, 3) = in7(a, 3)
                kfl(nfla, 4) = in7(a, 4)
                nfla = nfla + 1
                kfl(nfla, 1) = in7(a, 1)
                kfl(nfla, 2) = in7(a, 3)
                kfl(nfla, 3) = in7(a, 4)
                kfl(nfla, 4) = in7(a, 2)
                kfl(nfla, 5) = a
            End If

            ' With ea at 0, a six-node element is reduced to the triangle on its nodes 1, 3 and 5.
            If (in5(le(a), 2) = 6 And ea = 0) Then
                kfl(nfla, 1) = in7(a, 1)
                kfl(nfla, 2) = in7(a, 3)
                kfl(nfla, 3) = in7(a, 5)
                kfl(nfla, 4) = 0
            End If
            If (in5(le(a), 2) = 6 And ea = 1) Then
                kfl(nfla, 1) = in7(a, 1)
                kfl(nfla, 2) = in7(a, 2)
                kfl(nfla, 3) = in7(a, 3)
                kfl(nfla, 4) = 0
            End If

            ' Eight-node elements are split like four-node ones, but on nodes 1, 3, 5 and 7:
            ' triangle (1,3,5) with 7 left out, then (1,5,7) with 3 left out.
            If (in5(le(a), 2) = 8 And ea = 0) Then
                kfl(nfla, 1) = in7(a, 1)
                kfl(nfla, 2) = in7(a, 3)
                kfl(nfla, 3) = in7(a, 5)
                kfl(nfla, 4) = in7(a, 7)
                nfla = nfla + 1
                kfl(nfla, 1) = in7(a, 1)
                kfl(nfla, 2) = in7(a, 5)
                kfl(nfla, 3) = in7(a, 7)
                kfl(nfla, 4) = in7(a, 3)
                kfl(nfla, 5) = a
            End If
            If (in5(le(a), 2) = 8 And ea = 1) Then
                kfl(nfla, 1) = in7(a, 1)
                kfl(nfla, 2) = in7(a, 2)
                kfl(nfla, 3) = in7(a, 3)
                kfl(nfla, 4) = in7(a, 4)
                nfla = nfla + 1
                kfl(nfla, 1) = in7(a, 1)
                kfl(nfla, 2) = in7(a, 3)
                kfl(nfla, 3) = in7(a, 4)
                kfl(nfla, 4) = in7(a, 2)
                kfl(nfla, 5) = a
            End If
1000:
        Next a
        ' Moves the element number to column 10, where kanten_bestimmen reads it, and zeroes
        ' columns 5 and 11 for the later steps.
        For a = 1 To nfla
            kfl(a, 10) = kfl(a, 5)
            kfl(a, 5) = 0
            kfl(a, 11) = 0
        Next a
    End Sub

    ''' <summary>
    ''' Alternative without filtering: one face per element from its first three nodes, column 4
    ''' repeating node 1, and the element number stored in both columns 5 and 10.
    ''' </summary>
    Public Sub nfla_fuer_2d_elemente_neu()
        Dim ea As Integer
        Dim a, b, c, d As Integer
        ea = 0
        nfla = 0
        For a = 1 To nel
            nfla = nfla + 1
            kfl(nfla, 1) = in7(a, 1)
            kfl(nfla, 2) = in7(a, 2)
            kfl(nfla, 3) = in7(a, 3)
            kfl(nfla, 4) = in7(a, 1)
            kfl(nfla, 5) = a
            kfl(nfla, 10) = a
        Next a
    End Sub
    ''' <summary>
    ''' Needs kfl and nfla from one of the methods above. Face f yields edge 3f-2 on nodes 1-2, 3f-1
    ''' on nodes 2-3 and 3f on nodes 1-3. Each edge gets a numeric key from its smaller and larger
    ''' node, then is tagged with node sum and edge number and sorted for fla_search2c.
    ''' </summary>
    Sub kanten_bestimmen()
        Dim ibee(nfla * 3) As Integer
        ReDim in7d(0 To nfla * 3)
        ' Input ist globales Array - kfl(nfla, 6) ---> kfl(nel, 6)
        Dim in1 As Integer
        Dim in2 As Integer
        Dim in3 As Integer
        Dim in4 As Integer
        Dim kante As String
        Dim in6 As Integer
        Dim in7 As Integer
        Dim in8 As Single
        Dim in9() As String
        Dim in12 As Integer
        Dim in13 As Integer
        Dim in15 As Integer
        Dim in16 As Double
        Dim in17 As Integer
        Dim in18 As String
        Dim in19 As Integer
        Dim kl As String
        Dim kl1 As String
        ' Clears the in7ka rows of the previous run, up to the old nelka, before the count is
        ' reset.
        For in1 = 1 To nelka
            For in2 = 1 To 3
                in7ka(in1, in2) = 0
            Next
        Next
        nelka = 0
        in2 = 0
        For in1 = 1 To nfla
            in3 = kfl(in1, 1)
            in4 = kfl(in1, 2)
            in6 = kfl(in1, 3)
            ' Putting the smaller node first makes the key independent of the direction in which a
            ' face walks the edge, so both faces sharing it produce the same key.
            If (in3 < in4) Then kante = Str(in3) & "-" & Str(in4) Else kante = Str(in4) & "-" & Str(in3)
            in2 = in2 + 1
            ibee(in2) = Val(kante)
            in7d(in2) = in3 + in4 ' Kante namens in2 kann definiert werden durch in7d(i)
            If (in4 < in6) Then kante = Str(in4) & "-" & Str(in6) Else kante = Str(in6) & "-" & Str(in4)
            in2 = in2 + 1
            ibee(in2) = Val(kante)
            in7d(in2) = in4 + in6
            If (in3 < in6) Then kante = Str(in3) & "-" & Str(in6) Else kante = Str(in6) & "-" & Str(in3)
            in2 = in2 + 1
            ibee(in2) = Val(kante)
            in7d(in2) = in6 + in3
            in19 = kfl(in1, 10)
            ' Edges of faces whose element's in5 row has a negative column 4 or column 3 below 20
            ' get a node sum of 0, so they can only match other rows that also carry 0.
            If (in5(le(in19), 4) < 0 Or in5(le(in19), 3) < 20) Then
                in7d(in2 - 2) = 0
                in7d(in2 - 1) = 0
                in7d(in2) = 0
            End If
        Next
        in7 = 3
        ReDim in9(0 To nfla * in7)
        in2 = nfla * in7
        ' Common scale factor for all keys. Whenever a scaled key reaches 2*10^9, the factor is
        ' halved and the loop restarts at the first edge, keeping every key in Integer range.
        ' Example: key 3 gives 3.9*10^9, the factor drops to 6.5*10^8, and the key becomes
        ' 1950000000.
        in8 = 1.3 * 10 ^ 9
1000:
        For in1 = 1 To in2
            in16 = ibee(in1) * in8
            in16 = Math.Abs(in16)
            If (in16 < 2.0 * 10 ^ 9) Then
                in15 = Int(in16)
                in9(in1) = Str(in15)
            Else
                ' If the factor falls to 0.1 or below, the loop moves on and leaves this row
                ' unset.
                in8 = in8 / 2
                If (in8 > 0.1) Then GoTo 1000
            End If
        Next
        in13 = 1
        If (in13 = 0) Then
            For in1 = 1 To in2
                in9(in1) = in9(in1) & Str(in7d(in1)) & "      " & Str(in1)
            Next
        Else
            For in1 = 1 To in2
                ' Str puts a sign space before the number; the inner loop copies only the digits
                ' into the nine-character field kl, left-aligned, so 57 becomes "57" and seven
                ' spaces.
                in13 = Len(Str(in7d(in1)))
                kl = "         "
                kl1 = Str(in7d(in1))
                For in17 = 1 To in13
                    Mid(kl, in17, 1) = Mid(kl1, in17 + 1, 1)
                Next
                ' Rows of the same edge share the key and padded sum and differ only in the
                ' trailing edge number, so sorting places them next to each other.
                in9(in1) = in9(in1) & kl & "       " & Str(in1)

            Next
        End If
        wert = in2
        ' Sorts in place over rows 1 to in2; row 0 is not used.
        sorting(in9, 1, in2)

        ' Takes the edge number back off each sorted row. The last nine characters are read with
        ' Val into in7d, then the digits and the space before them are cut. Example: edge 42 ends
        ' in " 42", so in3 is 2 and three characters go.
        For in1 = 1 To in2
            in12 = Len(in9(in1))
            in18 = Mid(in9(in1), in12 - 8, 9)
            in7d(in1) = Val(in18)
            in3 = 1
            If (in7d(in1) >= 10) Then in3 = 2
            If (in7d(in1) >= 100) Then in3 = 3
            If (in7d(in1) >= 1000) Then in3 = 4
            If (in7d(in1) >= 10000) Then in3 = 5
            If (in7d(in1) >= 100000) Then in3 = 6
            If (in7d(in1) >= 1000000) Then in3 = 7
            If (in7d(in1) >= 10000000) Then in3 = 8
            in9(in1) = Mid(in9(in1), 1, in12 - in3 - 1)
        Next
        fla_search2c(in9)
        If (wert_2 = 1) Then
            For in1 = 1 To nfla
                kfl(in1, 5) = 0
            Next
            nface = 0
        End If
        ReDim ibe(nfla)
        For in1 = 1 To nfla
            ibe(in1) = in1
        Next in1
        ' Removes the sign marks fla_search2c put on node numbers, so columns 1 to 4 of kfl hold
        ' plain node numbers again.
        For in1 = 1 To nfla
            For in2 = 1 To 4
                kfl(in1, in2) = Math.Abs(kfl(in1, in2))
            Next
        Next

        Me.Close()
    End Sub
    ''' <summary>
    ''' Recursive quicksort with the last element as pivot. k skips values not above it and l skips
    ''' values not below it, and out-of-place pairs are swapped. The pivot is then swapped to k
    ''' before both sides are sorted. ByVal still sorts the caller's array, since only the reference
    ''' is copied.
    ''' </summary>
    Public Sub sorting(ByVal a As String(), ByVal leftBound As Integer, ByVal rightBound As Integer)
        If leftBound < rightBound Then
            Dim v As String = a(rightBound)
            Dim k As Integer = leftBound
            Dim l As Integer = rightBound - 1
            While (k < l)
                While (k <= l And a(k) <= v) : k = k + 1 : End While
                While (l >= k And a(l) >= v) : l = l - 1 : End While
                If k < l Then
                    Dim t As String = a(l)
                    a(l) = a(k)
                    a(k) = t
                End If
            End While
            ' If k ran up to rightBound, nothing is swapped and the right-hand call gets an empty
            ' range.
            If a(rightBound) < a(k) Then
                Dim t As String = a(rightBound)
                a(rightBound) = a(k)
                a(k) = t
            End If
            Call sorting(a, leftBound, k - 1)
            Call sorting(a, k + 1, rightBound)
        End If
    End Sub
    ''' <summary>
    ''' Reports in wert whether faces nel1 and nel2 lie in nearly the same plane (0) or not (1).
    ''' Node numbers are made positive first because fla_search2c may have negated them.
    ''' </summary>
    Public Sub ebenengleichung(ByVal i1, ByVal i2, ByVal i3, ByVal j1, ByVal j2, ByVal j3, ByVal nel1, ByVal nel2)
        ' Die objektorientierte Datenstruktur 2d bleibt bei nfla_fuer_2d_elemente_neu unberührt
        ' Alle Elementinformationen stehen im Array kfl(a), kfl(a,0) bleibt leer.
        ' kfl(.,1), kfl(.,2), kfl(.,3), und eventuell kfl(.,4): Knotennummern der zuletzt entdeckten
        ' Ein-, Zwei-, Dreieckselemente. (kfl(.,4) nur bei Interface-Elementen)
        ' kfl(.,5): Eltabnumm des zuletzt entdeckten Elements
        If i1 < 0 Then i1 = i1 * -1
        If i2 < 0 Then i2 = i2 * -1
        If i3 < 0 Then i3 = i3 * -1
        If j1 < 0 Then j1 = j1 * -1
        If j2 < 0 Then j2 = j2 * -1
        If j3 < 0 Then j3 = j3 * -1
        Dim x1, y1, z1, x2, y2, z2, x3, y3, z3 As Single
        Dim dx1, dy1, dz1, dx2, dy2, dz2, axx, axy, axz, ebest As Single
        Dim i, ta, tb, tc, td As Single
        Dim aa, bb, cc, dd, ee, ff, aa1, bb1, cc1, dd1, ad As Single

        ' Reuses cached coefficients. Because zero in column 1 means not cached, a face whose
        ' normal has an x part of exactly zero is recomputed on every call.
        If Not aba(nel1, 1) = 0 Then
            ta = aba(nel1, 1)
            tb = aba(nel1, 2)
            tc = aba(nel1, 3)
            td = aba(nel1, 4)
        End If

        If (aba(nel1, 1) = 0) Then
            ' Führe die Rechnung aus, nehme ta, usw als Ebenenkonstanten
            x1 = din8(i1, 1) + xe_z
            y1 = din8(i1, 2) + ye_z
            z1 = din8(i1, 3) + ze_z
            x2 = din8(i2, 1) + xe_z
            y2 = din8(i2, 2) + ye_z
            z2 = din8(i2, 3) + ze_z
            x3 = din8(i3, 1) + xe_z
            y3 = din8(i3, 2) + ye_z
            z3 = din8(i3, 3) + ze_z
            dx1 = x2 - x1
            dy1 = y2 - y1
            dz1 = z2 - z1
            dx2 = x3 - x1
            dy2 = y3 - y1
            dz2 = z3 - z1
            axx = dy1 * dz2 - dy2 * dz1
            axy = dz1 * dx2 - dz2 * dx1
            axz = dx1 * dy2 - dx2 * dy1
            dd = axx * x1 + axy * y1 + axz * z1
            ta = axx
            tb = axy
            tc = axz
            td = dd
            If aba(nel1, 1) = 0 Then
                aba(nel1, 1) = ta
                aba(nel1, 2) = tb
                aba(nel1, 3) = tc
                aba(nel1, 4) = td
            End If
        End If

        ' Jetzt wird genauso für das zweite Element verfahren
        Dim heb1, heb2, heb3, heb4 As Single

        If Not aba(nel2, 1) = 0 Then
            heb1 = aba(nel2, 1)
            heb2 = aba(nel2, 2)
            heb3 = aba(nel2, 3)
            heb4 = aba(nel2, 4)
        End If

        If (aba(nel2, 1) = 0) Then
            x1 = din8(j1, 1) + xe_z
            y1 = din8(j1, 2) + ye_z
            z1 = din8(j1, 3) + ze_z
            x2 = din8(j2, 1) + xe_z
            y2 = din8(j2, 2) + ye_z
            z2 = din8(j2, 3) + ze_z
            x3 = din8(j3, 1) + xe_z
            y3 = din8(j3, 2) + ye_z
            z3 = din8(j3, 3) + ze_z
            dx1 = x2 - x1
            dy1 = y2 - y1
            dz1 = z2 - z1
            dx2 = x3 - x1
            dy2 = y3 - y1
            dz2 = z3 - z1
            axx = dy1 * dz2 - dy2 * dz1
            axy = dz1 * dx2 - dz2 * dx1
            axz = dx1 * dy2 - dx2 * dy1
            dd = axx * x1 + axy * y1 + axz * z1
            heb1 = axx
            heb2 = axy
            heb3 = axz
            heb4 = dd
            If aba(nel2, 1) = 0 Then
                aba(nel2, 1) = heb1
                aba(nel2, 2) = heb2
                aba(nel2, 3) = heb3
                aba(nel2, 4) = heb4
            End If
        End If

        ' Absolute cosine between the normals, so face orientation does not matter. Example:
        ' normals (0,0,2) and (0,1,2) give 4/sqrt(4*5) = 0.894, not above 0.91, so wert = 1.
        ebest = ta * heb1 + tb * heb2 + tc * heb3
        If ebest < 0 Then ebest = ebest * -1
        ad = (ta * ta + tb * tb + tc * tc) * (heb1 * heb1 + heb2 * heb2 + heb3 * heb3)
        ' A degenerate face with a zero normal leaves ad at 0, so the pair counts as not planar.
        If (ad > 0) Then
            ad = ebest / Math.Sqrt(ad)
        End If

        If ad > 0.91 Then 'Planare Fläche
            wert = 0
        Else
            wert = 1
        End If

    End Sub
    ''' <summary>
    ''' Brute-force alternative to the sorted search: each edge of every face is compared with all
    ''' three edges of every other face in both directions, about nfla squared comparisons. An edge
    ''' found nowhere else is appended to in7ka with its nodes and face; no plane test is made.
    ''' </summary>
    Public Sub fla_search2c_2d()
        '2d handles only 3-node-elements. Therefore the fla_search function for 3d elements can be compared to the 2d search altered by this sub
        ' Search all one-sided-surfaces and bring them into surface-array
        ' nface is the number of faces in the Model Boundary of class mbe
        Dim la, lb, lac, lbc, ld, lec, lfc As Integer
        nelka = 0
        For ca = 1 To nfla
            lac = kfl(ca, 1)
            lbc = kfl(ca, 2)
            lfc = 3
            'Kante AB
            For cb = 1 To nfla
                ' nfla-times search for surface neighbor elements
                If ca = cb Then GoTo 881
                lec = kfl(cb, 1)
                lfc = kfl(cb, 2)
                ld = kfl(cb, 3)
                ' These six tests cover cb's edges 1-2, 2-3 and 3-1 in both directions. A match
                ' jumps to the next edge of ca without appending.
                If lac = lec And lbc = lfc Then GoTo 882
                If lbc = lec And lac = lfc Then GoTo 882
                If lac = lfc And lbc = ld Then GoTo 882
                If lac = ld And lbc = lfc Then GoTo 882
                If lac = ld And lbc = lec Then GoTo 882
                If lac = lec And lbc = ld Then GoTo 882
881:        Next cb
            'At this point the face is defined as Boundary face!
            nelka = nelka + 1
            in7ka(nelka, 1) = lac
            in7ka(nelka, 2) = lbc
            in7ka(nelka, 3) = ca
882:        ' goto for positive search
            lac = kfl(ca, 2)
            lbc = kfl(ca, 3)
            lfc = 3
            'Kante BC
            For cb = 1 To nfla
                ' nfla-times search for surface neighbor elements
                If ca = cb Then GoTo 991
                lec = kfl(cb, 1)
                lfc = kfl(cb, 2)
                ld = kfl(cb, 3)
                If lac = lec And lbc = lfc Then GoTo 992
                If lbc = lec And lac = lfc Then GoTo 992
                If lac = lfc And lbc = ld Then GoTo 992
                If lac = ld And lbc = lfc Then GoTo 992
                If lac = ld And lbc = lec Then GoTo 992
                If lac = lec And lbc = ld Then GoTo 992
991:        Next cb
            'At this point the face is defined as Boundary face!
            nelka = nelka + 1
            in7ka(nelka, 1) = lac
            in7ka(nelka, 2) = lbc
            in7ka(nelka, 3) = ca
992:        lac = kfl(ca, 3)
            lbc = kfl(ca, 1)
            lfc = 3
            'Kante CA
            For cb = 1 To nfla
                ' nfla-times search for surface neighbor elements
                If ca = cb Then GoTo 6644
                lec = kfl(cb, 1)
                lfc = kfl(cb, 2)
                ld = kfl(cb, 3)
                If lac = lec And lbc = lfc Then GoTo 6665
                If lbc = lec And lac = lfc Then GoTo 6665
                If lac = lfc And lbc = ld Then GoTo 6665
                If lac = ld And lbc = lfc Then GoTo 6665
                If lac = ld And lbc = lec Then GoTo 6665
                If lac = lec And lbc = ld Then GoTo 6665
6644:       Next cb
            'At this point the face is defined as Boundary face!
            nelka = nelka + 1
            in7ka(nelka, 1) = lac
            in7ka(nelka, 2) = lbc
            in7ka(nelka, 3) = ca
6665:   Next ca
    End Sub
    ''' <summary>
    ''' Expects the sorted rows of kanten_bestimmen, with in7d in the same order giving each row's
    ''' edge number. Two equal neighbouring rows are one edge of two faces. Coplanar pairs are
    ''' logged in kfl columns 6 and 7 and dropped; every other edge goes once into in7ka, then is
    ''' thinned by two cancel passes.
    ''' </summary>
    Sub fla_search2c(ByVal ibee)
        Dim intone As Long
        Dim intver As Long
        Dim intein As Long
        Dim ka As Integer
        Dim ka1 As Integer
        Dim kxx As String
        Dim kxx1 As String
        Dim l As Integer
        Dim l1 As Integer
        Dim k2 As Integer
        Dim k3 As Integer
        Dim k4 As Integer
        Dim k5 As Integer
        Dim k6 As Integer
        Dim k7 As Integer
        Dim i1, i2, i3, j1, j2, j3 As Integer
        Dim zahl3 As Integer
        Dim zahl33 As Integer
        Dim zahl1 As Decimal
        Dim zahl2 As Decimal
        Dim hethe As Integer
        hethe = 0
        k3 = 3
        wert = nfla * 3
        zahl3 = wert
        ' Re-dimensioning clears the plane cache, so coefficients from an earlier run are never
        ' reused.
        ReDim aba(nel + nfla + 10000, 4)
        For l = 1 To nfla
            aba(l, 1) = 0
        Next
        l = 0
        l1 = 0
        Do
            l = l + 1
            If l > zahl3 Then GoTo 1001
            ' Str writes a leading space, so the second character is the first digit of the scaled
            ' key; "0" there means the key is zero and the row is skipped.
            kxx = Mid(ibee(l), 2, 1)
            If (kxx = "0") Then GoTo 1000
            kxx = ibee(l)
            ' The last row has no successor and is compared with "0" instead.
            If (l = zahl3) Then
                kxx1 = "0"
                GoTo 6664
            End If
            kxx1 = ibee(l + 1)
6664:       zahl33 = 1
            If (zahl33 = 1) Then
                'positive Zahlen
                zahl1 = CDec(Replace(kxx, " ", ""))
                zahl2 = CDec(Replace(kxx1, " ", ""))
                If (zahl2 > zahl1) Then
                    zahl1 = CDec(Replace(kxx1, " ", ""))
                    zahl2 = CDec(Replace(kxx, " ", ""))
                End If
                If (zahl2 * 100 / zahl1 = 100) Then
                    kxx1 = kxx
                End If
            End If
            ' -1 stands for no partner row; ebenengleichung overwrites it with 0 or 1 when a pair
            ' is tested.
            wert = -1

            If (kxx = kxx1) Then
                k6 = in7d(l)
                ' Int((k6 + 2) / 3) rounds up from edge to face; edge 7 lies in face 3.
                k4 = Int((k6 + (k3 - 1)) / k3)
                i1 = kfl(k4, 1)
                i2 = kfl(k4, 2)
                i3 = kfl(k4, 3)
                k5 = in7d(l + 1)
                k2 = Int((k5 + (k3 - 1)) / k3)
                j1 = kfl(k2, 1)
                j2 = kfl(k2, 2)
                j3 = kfl(k2, 3)
                Call ebenengleichung(i1, i2, i3, j1, j2, j3, k4, k2)
                If (wert = 0) Then
                    hethe = hethe + 1
                    kfl(hethe, 6) = k4
                    kfl(hethe, 7) = k2
                    ' intein is the first edge number of face k4, so k7 is the edge's place in
                    ' that face; edge 7 gives 7 - 7 + 1 = 1. The node at that place is negated to
                    ' mark the shared coplanar edge.
                    intein = (k4 * k3) - (k3 - 1)
                    k7 = (k6 - intein) + 1
                    If (k7 = 1) Then
                        kfl(k4, 1) = -kfl(k4, 1)
                    End If
                    If (k7 = 2) Then
                        kfl(k4, 2) = -kfl(k4, 2)
                    End If
                    If (k7 = 3) Then
                        kfl(k4, 3) = -kfl(k4, 3)
                    End If
                    intein = (k2 * k3) - (k3 - 1)
                    k7 = (k5 - intein) + 1
                    If (k7 = 1) Then
                        kfl(k2, 1) = -kfl(k2, 1)
                    End If
                    If (k7 = 2) Then
                        kfl(k2, 2) = -kfl(k2, 2)
                    End If
                    If (k7 = 3) Then
                        kfl(k2, 3) = -kfl(k2, 3)
                    End If

                End If
            End If
            ' From here on an error ends the walk at 1002, which drops the last counted edge.
            On Error GoTo 1002
            If (kxx = kxx1 And wert = 0) Then
                l = l + 1
                GoTo 1000
            End If
            ' Stores the row's edge with the face's nodes for its place (1: nodes 1-2, 2: nodes
            ' 2-3, 3: nodes 1-3) and the face number, all made positive.
            intone = in7d(l)
            l1 = l1 + 1
            intver = Int((intone + (k3 - 1)) / k3)
            intein = intver * k3 - (k3 - 1)
            k4 = intone - intein + 1
            If (k4 = 1) Then
                ka = 1
                ka1 = 2
            End If
            If (k4 = 2) Then
                ka = 2
                ka1 = 3
            End If
            If (k4 = 3) Then
                ka = 1
                ka1 = 3
            End If
            in7ka(l1, 1) = kfl(intver, ka)
            in7ka(l1, 2) = kfl(intver, ka1)
            in7ka(l1, 3) = intver
            If (in7ka(l1, 1) < 0) Then
                in7ka(l1, 1) = in7ka(l1, 1) * -1
            End If
            If (in7ka(l1, 2) < 0) Then
                in7ka(l1, 2) = in7ka(l1, 2) * -1
            End If
            If (in7ka(l1, 3) < 0) Then
                in7ka(l1, 3) = in7ka(l1, 3) * -1
            End If
            ' For a pair that is not coplanar, the partner row is skipped so the shared edge is
            ' stored once; an unpaired row (wert still -1) is stored alone.
            If (wert = 1) Then l = l + 1
1000:
        Loop
1002:
        l1 = l1 - 1
1001:
        nelka = l1
        wert = hethe
        Dim lx, ly, lz, lx1, ly1, lx2, ly2, l3 As Integer
        ' Two stored edges on the same node pair cancel each other: both rows become nodes 1 and
        ' 1, and rows with equal nodes are ignored by both passes.
        For l = 1 To nelka
            lx = in7ka(l, 1)
            ly = in7ka(l, 2)
            For l1 = 1 To nelka
                If (l <> l1 And lx <> ly) Then
                    lx1 = in7ka(l1, 1)
                    ly1 = in7ka(l1, 2)
                    If ((lx = lx1 Or lx = ly1) And (ly = lx1 Or ly = ly1)) Then
                        in7ka(l, 1) = 1
                        in7ka(l, 2) = 1
                        in7ka(l1, 1) = 1
                        in7ka(l1, 2) = 1
                        GoTo 31
                    End If
                End If
            Next l1
31:     Next l
        'Damit hätten wir alle anderen Frontkanten aufgehoben
        'Jetzt hither überprüfen, ob vielleicht 2 Flächen aufeinanderliegen und die anderen Front kanten bilden
        For l = 1 To nfla
            ' A stored edge is also cancelled if it matches, ignoring signs, an edge of any face
            ' whose marking node in kfl is negative. Here lx-ly is nodes 1-2, lx1-ly1 is nodes
            ' 2-3, and lz-l3 is nodes 3-1.
            lx = kfl(l, 1)
            ly = kfl(l, 2)
            lx1 = kfl(l, 2)
            If (lx < 0) Then lx = lx * -1
            If (ly < 0) Then ly = ly * -1
            If (lx1 < 0) Then lx1 = lx1 * -1
            ly1 = kfl(l, 3)
            lz = kfl(l, 3)
            If (ly1 < 0) Then ly1 = ly1 * -1
            If (lz < 0) Then lz = lz * -1
            l3 = kfl(l, 1)
            If (l3 < 0) Then l3 = l3 * -1
            For l1 = 1 To nelka
                lx2 = in7ka(l1, 1)
                ly2 = in7ka(l1, 2)
                If (lx2 <> ly2) Then
                    If (lx2 < 0) Then lx2 = lx2 * -1
                    If (ly2 < 0) Then ly2 = ly2 * -1
                    If ((lx = lx2 Or lx = ly2) And (ly = lx2 Or ly = ly2) And kfl(l, 1) < 0) Then
                        in7ka(l1, 1) = 1
                        in7ka(l1, 2) = 1
                        GoTo 4477
                    End If

                    If ((lx1 = lx2 Or lx1 = ly2) And (ly1 = lx2 Or ly1 = ly2) And kfl(l, 2) < 0) Then
                        in7ka(l1, 1) = 1
                        in7ka(l1, 2) = 1
                        GoTo 4477
                    End If
                    If ((lz = lx2 Or lz = ly2) And (l3 = lx2 Or l3 = ly2) And kfl(l, 3) < 0) Then
                        in7ka(l1, 1) = 1
                        in7ka(l1, 2) = 1
                        GoTo 4477
                    End If
                End If
4477:       Next l1
        Next

        ' Die Variable in7ka(b, 1) und in7ka(b, 2) sind die Flächenknoten, aber mit Vordecimalen
    End Sub

    Private Sub hidden_line_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
