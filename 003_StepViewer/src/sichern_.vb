Imports System.IO
Imports System.Globalization

''' <summary>
''' The viewer's own part of module sichern_ (the rest is 002's sichern.vb, linked in): loading,
''' adding, saving and exporting model files. The MUP/FEM layout is the one 001's MUPReader reads:
''' $NGR (group rows: type in columns 24-31, material 37-52, colour R*65536+G*256+B in 57-71),
''' $EKN (group in columns 7-10, nodes in 12-17, 19-24, 26-31), $COOR (X, Y, Z in 17-30, 32-45,
''' 47-60), optional $ZOOM_DX11 and $ZOOM blocks (read over) and $MARKUP (text markups), then
''' -ENDE-.
''' </summary>
Partial Module sichern_

    ' Node and group lookups of the running DXF import (dxfkon).
    Private dxf_knoten As Dictionary(Of String, Integer)
    Private dxf_gruppen As Dictionary(Of String, Integer)
    Private dxf_linien As List(Of Integer())
    Private dxf_offen As List(Of Integer())
    Private dxf_layer As List(Of String)

    ''' <summary>
    ''' Reads the MUP/FEM file datei_name as the new model and shows it.
    ''' </summary>
    Public Sub einladen()
        If datei_fehlt() Then Exit Sub
        If Not mup_lesen(True, 0) Then Exit Sub

        ' The loaded file becomes the model file: its folder the MUP folder, its name meansfile.
        meansdatei = datei_name
        modelldatei_teilen()
        Form1.netzwerk_sichern()
        modell_zeigen()
    End Sub

    ''' <summary>
    ''' Adds the MUP/FEM file datei_name to the model loaded; its groups follow the model's.
    ''' </summary>
    Public Sub fem_datei_zusammenfuegen()
        If datei_fehlt() Then Exit Sub
        ' import.datei_einladen has already raised ngrup by one for the added file.
        If Not mup_lesen(False, ngrup - datei_hinzufügen) Then Exit Sub
        modell_zeigen()
    End Sub

    ''' <summary>
    ''' Reads datei_name into the arrays. neu = True replaces the model; otherwise nodes,
    ''' elements and faces are appended and the file's groups start after group g0.
    ''' </summary>
    Private Function mup_lesen(neu As Boolean, g0 As Integer) As Boolean
        Dim reader As StreamReader = Nothing
        Dim zeile As String
        Dim naechste As String = Nothing
        Dim i, k, n3, k0, e0, f0 As Integer
        Dim nel_datei, ngrup_datei, neck_datei As Integer

        If neu Then
            neck = 0
            nel = 0
            nfla = 0
            ngrup = 0
            markup_anzahl = 0
        End If
        k0 = neck
        e0 = nel
        f0 = nfla

        On Error GoTo fehler_einladen
        reader = New StreamReader(datei_name)
        Do Until reader.EndOfStream And naechste Is Nothing
            If naechste Is Nothing Then
                zeile = reader.ReadLine
            Else
                zeile = naechste
                naechste = Nothing
            End If
            Select Case zeile
                Case "$NGR"
                    zeile = reader.ReadLine
                    nel_datei = Val(Mid(zeile, InStr(zeile, "ELEMENTE:") + 10))
                    zeile = reader.ReadLine
                    ngrup_datei = Val(Mid(zeile, InStr(zeile, "ELEMENTGRUPPEN:") + 15))
                    felder_pruefen(0, e0 + nel_datei, g0 + ngrup_datei)
                    zeile = reader.ReadLine
                    zeile = reader.ReadLine
                    For i = 1 To ngrup_datei
                        zeile = reader.ReadLine
                        k = g0 + i
                        in5(k, 1) = 6
                        If UCase(Trim(Mid(zeile, 24, 8))) = "LINE2" Then
                            in5(k, 2) = 2
                            in5(k, 3) = 501
                        Else
                            in5(k, 2) = 3
                            in5(k, 3) = 60
                        End If
                        ' Columns 19-23 hold -1 for a hidden group (as sichern writes them).
                        in5(k, 4) = 1
                        If Val(Mid(zeile, 19, 5)) = -1 Then in5(k, 4) = -1
                        in5(k, 5) = 0
                        If UCase(Trim(Mid(zeile, 37, 16))) = "ANISOTROP" Then in5(k, 5) = 1
                        farbe_setzen(k, Val(Trim(Mid(zeile, 57, 15))))
                    Next i
                Case "$EKN"
                    zeile = reader.ReadLine
                    zeile = reader.ReadLine
                    For i = 1 To nel_datei
                        zeile = reader.ReadLine
                        k = Val(Mid(zeile, 7, 4))
                        le(e0 + i) = 0
                        If k > 0 Then le(e0 + i) = g0 + k
                        in7(e0 + i, 1) = k0 + Val(Mid(zeile, 12, 6))
                        in7(e0 + i, 2) = k0 + Val(Mid(zeile, 19, 6))
                        n3 = Val(Mid(zeile, 26, 6))
                        in7(e0 + i, 3) = 0
                        If n3 > 0 Then in7(e0 + i, 3) = k0 + n3
                        in7(e0 + i, 4) = in7(e0 + i, 1)
                    Next i
                Case "$COOR"
                    zeile = reader.ReadLine
                    neck_datei = Val(Mid(zeile, InStr(zeile, "GESAMTKNOTEN:") + 15))
                    zeile = reader.ReadLine
                    zeile = reader.ReadLine
                    k = Val(Mid(zeile, InStr(zeile, "CADKNOTEN:") + 12))
                    If k > 0 Then neck_datei = k
                    felder_pruefen(k0 + neck_datei, 0, 0)
                    zeile = reader.ReadLine
                    For i = 1 To neck_datei
                        zeile = reader.ReadLine
                        din8(k0 + i, 1) = Val(Mid(zeile, 17, 14)) - xe_z
                        din8(k0 + i, 2) = Val(Mid(zeile, 32, 14)) - ye_z
                        din8(k0 + i, 3) = Val(Mid(zeile, 47, 14)) - ze_z
                    Next i
                Case "$ZOOM_DX11"
                    ' Twelve values (angles, translation, scale, shear): passed over.
                    For i = 1 To 12
                        zeile = reader.ReadLine
                    Next i
                Case "$ZOOM"
                    ' Six values, then optional flag and factor lines: passed over. A line that
                    ' is neither is read again as the next block marker.
                    For i = 1 To 6
                        zeile = reader.ReadLine
                    Next i
                    zeile = reader.ReadLine
                    If zeile = " 0" Or zeile = " 1" Then
                        zeile = reader.ReadLine
                        zeile = reader.ReadLine
                        If Mid(zeile, 1, 2) = " 0" Or Mid(zeile, 1, 2) = " ." Then
                            For i = 1 To 3
                                zeile = reader.ReadLine
                            Next i
                        Else
                            naechste = zeile
                        End If
                    Else
                        naechste = zeile
                    End If
                Case "$MARKUP"
                    ' A count, then eight lines per text markup (markup_felder 1..8); they are shown.
                    k = Val(reader.ReadLine)
                    markup_erstellen = 1
                    If markup_felder Is Nothing OrElse UBound(markup_felder, 2) < markup_anzahl + k Then ReDim Preserve markup_felder(8, markup_anzahl + k)
                    For i = 1 To k
                        markup_anzahl = markup_anzahl + 1
                        For n3 = 1 To 8
                            markup_felder(n3, markup_anzahl) = reader.ReadLine
                        Next n3
                    Next i
                Case "-ENDE-"
                    Exit Do
            End Select
        Loop
        reader.Close()

        If nel_datei = 0 Or neck_datei = 0 Then
            MsgBox("No valid MUP/FEM file: " & datei_name)
            Return False
        End If

        ' One face per element: kfl columns 1-3 the corners (a line repeats its 2nd node),
        ' column 4 the first node, column 10 the element.
        For i = 1 To nel_datei
            kfl(f0 + i, 1) = in7(e0 + i, 1)
            kfl(f0 + i, 2) = in7(e0 + i, 2)
            kfl(f0 + i, 3) = in7(e0 + i, 3)
            If in7(e0 + i, 3) = 0 Then kfl(f0 + i, 3) = in7(e0 + i, 2)
            kfl(f0 + i, 4) = in7(e0 + i, 1)
            kfl(f0 + i, 5) = 0
            kfl(f0 + i, 10) = e0 + i
        Next i
        neck = k0 + neck_datei
        nel = e0 + nel_datei
        nfla = f0 + nel_datei
        ngrup = g0 + ngrup_datei
        Return True

fehler_einladen:
        If Not reader Is Nothing Then reader.Close()
        MsgBox("Error reading " & datei_name & ": " & Err.Description)
        If neu Then
            neck = 0
            nel = 0
            nfla = 0
            ngrup = 0
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes the model to meansdatei (default MUP\netz.fem) in the layout einladen reads.
    ''' </summary>
    Public Sub sichern()
        Dim writer As StreamWriter
        Dim i, g, n3 As Integer
        Dim typ, mat As String

        If meansdatei = "" Then meansdatei = meansstruktur & "netz.fem"
        modelldatei_teilen()
        datei_name = meansdatei

        On Error GoTo fehler_sichern
        writer = New StreamWriter(meansdatei)
        writer.WriteLine("$NGR")
        writer.WriteLine("ANZAHL ELEMENTE:" & Str(nel))
        writer.WriteLine("ANZAHL ELEMENTGRUPPEN:" & Str(ngrup))
        writer.WriteLine("    NR   DOF   NEK SICHT  TYP          MATERIAL            FARBE")
        writer.WriteLine("-----------------------------------------------------------------------")
        For g = 1 To ngrup
            typ = "SHEL3"
            If in5(g, 2) = 2 Then typ = "LINE2"
            mat = "ISOTROP"
            If in5(g, 5) = 1 Then mat = "ANISOTROP"
            writer.WriteLine(CStr(g).PadLeft(6) & CStr(in5(g, 1)).PadLeft(6) & CStr(in5(g, 2)).PadLeft(6) & CStr(in5(g, 4)).PadLeft(5) _
                & typ.PadRight(8) & Space(5) & mat.PadRight(16) & Space(4) _
                & CStr(in5(g, 7) * 65536 + in5(g, 8) * 256 + in5(g, 9)).PadLeft(15))
        Next g
        writer.WriteLine("$EKN")
        writer.WriteLine("    NR NGR    EK1    EK2    EK3")
        writer.WriteLine("-------------------------------")
        For i = 1 To nel
            n3 = in7(i, 3)
            If in5(le(i), 2) = 2 Then n3 = 0
            writer.WriteLine(Right(CStr(i).PadLeft(6), 6) & CStr(le(i)).PadLeft(4) & " " & CStr(in7(i, 1)).PadLeft(6) _
                & " " & CStr(in7(i, 2)).PadLeft(6) & " " & CStr(n3).PadLeft(6))
        Next i
        writer.WriteLine("$COOR")
        writer.WriteLine("ANZAHL GESAMTKNOTEN: " & Str(neck))
        writer.WriteLine("ANZAHL ECKKNOTEN: " & Str(neck))
        writer.WriteLine("ANZAHL CADKNOTEN: " & Str(neck))
        writer.WriteLine("              NR              X              Y              Z")
        For i = 1 To neck
            writer.WriteLine(CStr(i).PadLeft(16) & zahl14(din8(i, 1) + xe_z) & " " & zahl14(din8(i, 2) + ye_z) & " " & zahl14(din8(i, 3) + ze_z))
        Next i
        If markup_anzahl > 0 Then
            writer.WriteLine("$MARKUP")
            writer.WriteLine(Str(markup_anzahl))
            For i = 1 To markup_anzahl
                For g = 1 To 8
                    writer.WriteLine(markup_felder(g, i))
                Next g
            Next i
        End If
        writer.WriteLine("-ENDE-")
        writer.Close()
        Exit Sub

fehler_sichern:
        MsgBox("Error saving " & meansdatei & ": " & Err.Description)
    End Sub

    ' A coordinate in 14 columns with a period, as $COOR needs it.
    Private Function zahl14(x As Single) As String
        Return x.ToString("0.0000000E+00", CultureInfo.InvariantCulture).PadLeft(14)
    End Function

    ' True, after a message, when the file datei_name to read is missing.
    Private Function datei_fehlt() As Boolean
        If File.Exists(datei_name) Then Return False
        MsgBox("File not found: " & datei_name)
        Return True
    End Function

    ' The model file meansdatei split into its folder meansstruktur and its name meansfile.
    Private Sub modelldatei_teilen()
        Dim i As Integer
        For i = Len(meansdatei) To 1 Step -1
            If Mid(meansdatei, i, 1) = "\" Then Exit For
        Next i
        If i > 0 Then meansstruktur = Mid(meansdatei, 1, i)
        meansfile = Mid(meansdatei, i + 1)
    End Sub

    ''' <summary>
    ''' Reads an OBJ file (v / f lines; g or o lines start a new group) as the new model. The
    ''' coordinates go to din8 as they are, since meshsimplify writes din8 without the offsets.
    ''' </summary>
    Public Sub obj_einladen()
        Dim zeilen() As String
        Dim teile() As String
        Dim i, j, nv, nf As Integer
        Dim nel_gruppe As Integer

        If datei_fehlt() Then Exit Sub
        On Error GoTo fehler_obj
        zeilen = File.ReadAllLines(datei_name)
        For i = 0 To zeilen.Length - 1
            teile = zeilen(i).Split(New Char() {" "c, Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
            If teile.Length = 0 Then Continue For
            If teile(0) = "v" Then nv = nv + 1
            If teile(0) = "f" Then nf = nf + teile.Length - 3
        Next i
        felder_pruefen(nv, nf, nf)

        neck = 0
        nel = 0
        nfla = 0
        ngrup = 1
        nel_gruppe = 0
        gruppe_setzen(1)
        For i = 0 To zeilen.Length - 1
            teile = zeilen(i).Split(New Char() {" "c, Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
            If teile.Length = 0 Then Continue For
            Select Case teile(0)
                Case "v"
                    neck = neck + 1
                    din8(neck, 1) = Val(teile(1))
                    din8(neck, 2) = Val(teile(2))
                    din8(neck, 3) = Val(teile(3))
                Case "g", "o"
                    ' A new group only once the current one has faces.
                    If nel > nel_gruppe Then
                        ngrup = ngrup + 1
                        gruppe_setzen(ngrup)
                        nel_gruppe = nel
                    End If
                Case "f"
                    ' Polygons are split into a fan of triangles; "a/b/c" gives the vertex a.
                    For j = 3 To teile.Length - 1
                        dreieck_anfuegen(Val(teile(1)), Val(teile(j - 1)), Val(teile(j)), ngrup)
                    Next j
            End Select
        Next i
        meansdatei = meansstruktur + "modell.mup"
        meansfile = "modell.mup"
        modell_zeigen()
        Exit Sub

fehler_obj:
        MsgBox("Error reading " & datei_name & ": " & Err.Description)
    End Sub

    ''' <summary>
    ''' Binary STL (80-byte header, facet count, 50 bytes per facet) as group ngrup; import.vb
    ''' falls back to it when the file has no ASCII facets.
    ''' </summary>
    Public Sub stl_binaer_importieren()
        Dim bytes() As Byte
        Dim anzahl As Long
        Dim i, k, p As Integer
        Dim ecke(3) As Integer

        If datei_fehlt() Then Exit Sub
        bytes = File.ReadAllBytes(datei_name)
        If bytes.Length >= 84 Then anzahl = BitConverter.ToUInt32(bytes, 80)
        If bytes.Length < 84 Or anzahl < 1 Or bytes.Length < 84 + 50 * anzahl Then
            MsgBox("No valid STL file (neither ASCII nor binary): " & datei_name)
            Exit Sub
        End If

        For i = 1 To anzahl
            ' Each record: normal (3 Single), 3 vertices (3 Single each), 2 attribute bytes.
            p = 84 + 50 * (i - 1) + 12
            For k = 1 To 3
                neck = neck + 1
                din8(neck, 1) = BitConverter.ToSingle(bytes, p) - xe_z
                din8(neck, 2) = BitConverter.ToSingle(bytes, p + 4) - ye_z
                din8(neck, 3) = BitConverter.ToSingle(bytes, p + 8) - ze_z
                ecke(k) = neck
                p = p + 12
            Next k
            dreieck_anfuegen(ecke(1), ecke(2), ecke(3), ngrup)
        Next i
        gruppe_setzen(ngrup)

        import.Close()
        meansdatei = meansstruktur + "modell.mup"
        meansfile = "modell.mup"
        Call zoom_means_berechnen()
    End Sub

    ''' <summary>
    ''' DXF import: 3DFACE entities and the LINE entities of the DXF export (three lines closing
    ''' a triangle give one triangle; other lines become LINE2 elements after the triangles).
    ''' The layer (the text after "=", if any) gives the group.
    ''' </summary>
    Public Sub dxfkon()
        Dim reader As StreamReader = Nothing
        Dim code, inhalt, art, layer As String
        Dim punkt(4, 3) As Single
        Dim n(4) As Integer
        Dim i, k, g As Integer
        Dim viereck As Boolean

        If datei_fehlt() Then Exit Sub
        On Error GoTo fehler_dxf
        ' On "add File" import.datei_einladen has already raised ngrup by one.
        If datei_hinzufügen = 1 Then
            ngrup = ngrup - 1
        Else
            felder_anlegen()
            neck = 0
            nel = 0
            nfla = 0
            ngrup = 0
        End If
        dxf_knoten = New Dictionary(Of String, Integer)
        dxf_gruppen = New Dictionary(Of String, Integer)
        dxf_linien = New List(Of Integer())
        dxf_offen = New List(Of Integer())
        dxf_layer = New List(Of String)

        art = ""
        layer = ""
        reader = New StreamReader(datei_name)
        Do Until reader.EndOfStream
            code = Trim(reader.ReadLine)
            inhalt = Trim(reader.ReadLine)
            If code = "0" Then
                ' The entity read so far ends here.
                If art = "LINE" Then
                    n(1) = dxf_knoten_nr(punkt(1, 1), punkt(1, 2), punkt(1, 3))
                    n(2) = dxf_knoten_nr(punkt(2, 1), punkt(2, 2), punkt(2, 3))
                    dxf_linie(n(1), n(2), layer)
                End If
                If art = "3DFACE" Then
                    g = dxf_gruppe(layer, False)
                    For k = 1 To 3
                        n(k) = dxf_knoten_nr(punkt(k, 1), punkt(k, 2), punkt(k, 3))
                    Next k
                    dreieck_anfuegen(n(1), n(2), n(3), g)
                    ' A fourth corner other than the third makes a quadrilateral: two triangles.
                    If viereck Then
                        n(4) = dxf_knoten_nr(punkt(4, 1), punkt(4, 2), punkt(4, 3))
                        If n(4) <> n(3) Then dreieck_anfuegen(n(1), n(3), n(4), g)
                    End If
                End If
                art = inhalt
                layer = ""
                viereck = False
                For i = 1 To 4
                    For k = 1 To 3
                        punkt(i, k) = 0
                    Next k
                Next i
            Else
                Select Case code
                    Case "8"
                        layer = inhalt
                    Case "10", "11", "12", "13"
                        punkt(Val(code) - 9, 1) = Val(inhalt)
                        If code = "13" Then viereck = True
                    Case "20", "21", "22", "23"
                        punkt(Val(code) - 19, 2) = Val(inhalt)
                    Case "30", "31", "32", "33"
                        punkt(Val(code) - 29, 3) = Val(inhalt)
                End Select
            End If
        Loop
        reader.Close()

        ' Lines left over, then all lines as LINE2 elements behind the triangles (their face
        ' repeats the 2nd node, as einladen makes it).
        dxf_linien.AddRange(dxf_offen)
        For Each l As Integer() In dxf_linien
            dreieck_anfuegen(l(0), l(1), l(1), dxf_gruppe(dxf_layer(l(2)), True))
            in7(nel, 3) = 0
        Next

        meansdatei = meansstruktur + "modell.mup"
        meansfile = "modell.mup"
        Call zoom_means_berechnen()
        Exit Sub

fehler_dxf:
        If Not reader Is Nothing Then reader.Close()
        MsgBox("Error reading " & datei_name & ": " & Err.Description)
    End Sub

    ' Node number of a DXF point; equal points share one node.
    Private Function dxf_knoten_nr(x As Single, y As Single, z As Single) As Integer
        Dim schluessel As String = x.ToString("R", CultureInfo.InvariantCulture) & ";" & y.ToString("R", CultureInfo.InvariantCulture) & ";" & z.ToString("R", CultureInfo.InvariantCulture)
        If Not dxf_knoten.ContainsKey(schluessel) Then
            neck = neck + 1
            din8(neck, 1) = x - xe_z
            din8(neck, 2) = y - ye_z
            din8(neck, 3) = z - ze_z
            dxf_knoten.Add(schluessel, neck)
        End If
        Return dxf_knoten(schluessel)
    End Function

    ' Group of a layer: " 2" and "NETZ EG=  2" (both written by the DXF export) are the same.
    Private Function dxf_gruppe(layer As String, linie As Boolean) As Integer
        Dim schluessel As String = Trim(Mid(layer, InStr(layer, "=") + 1))
        If linie Then schluessel = "LINE2 " & schluessel
        If Not dxf_gruppen.ContainsKey(schluessel) Then
            ngrup = ngrup + 1
            gruppe_setzen(ngrup)
            If linie Then
                in5(ngrup, 2) = 2
                in5(ngrup, 3) = 501
            End If
            dxf_gruppen.Add(schluessel, ngrup)
        End If
        Return dxf_gruppen(schluessel)
    End Function

    ' Three LINEs in a row that close a triangle (as the DXF export writes each element) give
    ' the triangle; otherwise the oldest line stays a line. A line is {node 1, node 2, layer no.}.
    Private Sub dxf_linie(n1 As Integer, n2 As Integer, layer As String)
        Dim a, b, c As Integer()
        dxf_layer.Add(layer)
        dxf_offen.Add(New Integer() {n1, n2, dxf_layer.Count - 1})
        If dxf_offen.Count < 3 Then Exit Sub
        a = dxf_offen(0)
        b = dxf_offen(1)
        c = dxf_offen(2)
        If a(1) = b(0) And b(1) = c(0) And c(1) = a(0) And a(0) <> b(0) And b(0) <> c(0) And c(0) <> a(0) Then
            dreieck_anfuegen(a(0), b(0), c(0), dxf_gruppe(dxf_layer(a(2)), False))
            dxf_offen.Clear()
        Else
            dxf_linien.Add(a)
            dxf_offen.RemoveAt(0)
        End If
    End Sub

    ' Appends a triangle as element and face nel = nfla of group g.
    Private Sub dreieck_anfuegen(n1 As Integer, n2 As Integer, n3 As Integer, g As Integer)
        nfla = nfla + 1
        kfl(nfla, 1) = n1
        kfl(nfla, 2) = n2
        kfl(nfla, 3) = n3
        kfl(nfla, 4) = n1
        kfl(nfla, 5) = 0
        kfl(nfla, 10) = nfla
        nel = nfla
        in7(nel, 1) = n1
        in7(nel, 2) = n2
        in7(nel, 3) = n3
        in7(nel, 4) = n1
        le(nel) = g
    End Sub

    ' A triangle group in the colours the STL import gives: yellow, red, green, blue in turn.
    Private Sub gruppe_setzen(g As Integer)
        Dim farben() As Integer = {16776960, 16711680, 65280, 255}
        in5(g, 1) = 6
        in5(g, 2) = 3
        in5(g, 3) = 60
        in5(g, 4) = 1
        farbe_setzen(g, farben((g - 1) Mod 4))
    End Sub

    ' The colour of group g from R*65536+G*256+B (as the files hold it): column 6 RGB(), 7-9
    ' red, green, blue.
    Private Sub farbe_setzen(g As Integer, farbwert As Integer)
        Dim rot, gruen, blau As Integer
        rot = Int(farbwert / 65536)
        gruen = Int((farbwert - 65536 * rot) / 256)
        blau = farbwert - (65536 * rot + 256 * gruen)
        in5(g, 6) = RGB(rot, gruen, blau)
        in5(g, 7) = rot
        in5(g, 8) = gruen
        in5(g, 9) = blau
    End Sub

    ''' <summary>
    ''' Sizes the model arrays to the limits when they are not yet (before an STL or DXF import,
    ''' whose size is not known beforehand).
    ''' </summary>
    Public Sub felder_anlegen()
        felder_pruefen(din8zulaessig, in7zulaessig, 1)
    End Sub

    ' Sizes the model arrays for a model that is larger than they are, keeping their content.
    Private Sub felder_pruefen(neck_neu As Integer, nel_neu As Integer, ngrup_neu As Integer)
        If din8 Is Nothing OrElse UBound(din8, 1) < neck_neu Then din8 = vergroessert(din8, Math.Max(neck_neu, din8zulaessig), 3)
        If in7 Is Nothing OrElse UBound(in7, 1) < nel_neu Then in7 = vergroessert(in7, Math.Max(nel_neu, in7zulaessig), 10)
        If kfl Is Nothing OrElse UBound(kfl, 1) < nel_neu Then kfl = vergroessert(kfl, Math.Max(nel_neu, in7zulaessig), 11)
        If le Is Nothing OrElse UBound(le) < nel_neu Then ReDim Preserve le(Math.Max(nel_neu, in7zulaessig))
        If in5 Is Nothing OrElse UBound(in5, 1) < Math.Max(ngrup_neu, nel_neu) Then in5 = vergroessert(in5, Math.Max(ngrup_neu, nel_neu) + 1, 10)
    End Sub

    ' A (n, spalten) array holding the rows of feld, which has as many columns.
    Private Function vergroessert(Of T)(feld As T(,), n As Integer, spalten As Integer) As T(,)
        Dim neu(n, spalten) As T
        If feld IsNot Nothing Then Array.Copy(feld, neu, feld.Length)
        Return neu
    End Function

    ' The model just read: view centred, parts window refreshed.
    Private Sub modell_zeigen()
        Call zoom_means_berechnen()
        eg.Close()
        eg.Show()
    End Sub

    ''' <summary>
    ''' After an import: the whole model in view (centre, scale and view through
    ''' Form1.gesamtansicht_view, which renders).
    ''' </summary>
    Public Sub zoom_means_berechnen()
        Form1.gesamtansicht_view()
    End Sub

    ''' <summary>
    ''' View centre xe_za/ye_za/ze_za = middle of the nodes' box, scale xmaxver = its largest side.
    ''' </summary>
    Public Sub gesamtansicht_module1()
        Dim kmin(3), kmax(3) As Single
        If neck = 0 Then Exit Sub
        abmessungen.box_berechnen(kmin, kmax)
        xe_za = (kmin(1) + kmax(1)) / 2
        ye_za = (kmin(2) + kmax(2)) / 2
        ze_za = (kmin(3) + kmax(3)) / 2
        xmaxver = Math.Max(kmax(1) - kmin(1), Math.Max(kmax(2) - kmin(2), kmax(3) - kmin(3)))
        If xmaxver = 0 Then xmaxver = 1
    End Sub

    ''' <summary>
    ''' Export form: cadfilter 4 writes meansstl\file.stl, 5 writes meansobj\file.obj.
    ''' </summary>
    Public Sub export_sichern()
        Dim writer As StreamWriter
        Dim i, g, anzahl As Integer
        If cadfilter = 4 Then
            wert = 5
            stepinterface.file_stl_erzeugen()
        End If
        If cadfilter = 5 Then
            ' As meshsimplify writes it, with the offsets added and a g line per group.
            meansfile = meansobj + "file.obj"
            writer = New StreamWriter(meansfile)
            writer.WriteLine("# " + Str(neck) + " vertices, " + Str(nfla))
            For i = 1 To neck
                writer.WriteLine("v " + Str(din8(i, 1) + xe_z) + " " + Str(din8(i, 2) + ye_z) + " " + Str(din8(i, 3) + ze_z))
            Next i
            g = -1
            anzahl = 0
            For i = 1 To nfla
                If in5(le(i), 4) = -1 Then Continue For
                If le(i) <> g Then
                    g = le(i)
                    writer.WriteLine("g " + Trim(Str(g)))
                End If
                writer.WriteLine("f " + Str(kfl(i, 1)) + " " + Str(kfl(i, 2)) + " " + Str(kfl(i, 3)))
                anzahl = anzahl + 1
            Next i
            writer.Close()
            MsgBox("OBJ-Export erfolgreich: Triangles= " & Str(anzahl))
        End If
    End Sub

    ''' <summary>
    ''' Keeps the node coordinates (din8 to din8_sicher) for wieder_oringal_koordinaten.
    ''' </summary>
    Public Sub original_koordinaten_sichern()
        Dim i, k As Integer
        ReDim din8_sicher(neck, 3)
        For i = 1 To neck
            For k = 1 To 3
                din8_sicher(i, k) = din8(i, k)
            Next k
        Next i
    End Sub

    ''' <summary>
    ''' Puts the kept coordinates back (din8_sicher to din8).
    ''' </summary>
    Public Sub wieder_oringal_koordinaten()
        Dim i, k As Integer
        If din8_sicher Is Nothing Then Exit Sub
        For i = 1 To Math.Min(neck, UBound(din8_sicher, 1))
            For k = 1 To 3
                din8(i, k) = din8_sicher(i, k)
            Next k
        Next i
    End Sub

End Module
