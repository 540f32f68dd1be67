''' <summary>
''' Lets the user choose which part of the loaded mesh to export, then writes it as a DXF file made
''' only of LINE entities. The first click on Button1 fills three option buttons with node, triangle
''' and group counts and relabels the button START. The second click turns the checked option into
''' outside_modus, closes the form and opens a save dialog. The chosen path goes into meansfile, and
''' dxf_sichern writes the header, tables, an empty blocks section and the entities, picking its
''' loops from outside_modus and kantenmodell_modus. Button2 and Button3 set cadfilter and hand over
''' to export_sichern instead, and Button4 only closes the form.
''' </summary>
Public Class dxf_save
    ''' <summary>
    ''' Click state of Button1: 0 means the options are not shown yet, 1 means the next click starts
    ''' the export. Nothing in this class sets it back to 0.
    ''' </summary>
    Dim dxf_infos As Integer = 0

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' The first click only fills in and preselects the options; no file is touched until the
        ' second click.
        If dxf_infos = 0 Then
            GroupBox1.Visible = True
            ' With kantenmodell_modus 0 only the parts option gets real counts, so it is the one
            ' preselected and the other two carry placeholder texts.
            If kantenmodell_modus = 0 Then
                Me.RadioButton2.Checked = False
                Me.RadioButton1.Checked = True
                Me.RadioButton3.Checked = False
                ' Str puts a leading space before non-negative numbers, so neck = 120 shows as
                ' "Active Parts  120 Nodes," with two spaces.
                Me.RadioButton1.Text = "Active Parts " & Str(neck) & " Nodes, " & Str(nel) & " Triangles, " & Str(ngrup) & " Groups"
                Me.RadioButton2.Text = "No Edges"
                Me.RadioButton3.Text = "No Lines"
            Else
                ' In edge mode the parts option shows the neck_sim, nel_sim and ngrup1 counts,
                ' while the edges option shows neck, nel and ngrup. Edges is preselected.
                Me.RadioButton1.Checked = False
                Me.RadioButton2.Checked = True
                Me.RadioButton3.Checked = False

                Me.RadioButton1.Text = "Active Parts " & Str(neck_sim) & " Nodes, " & Str(nel_sim) & " Triangles, " & Str(ngrup1) & " Groups"
                Me.RadioButton2.Text = "Active Edges " & Str(neck) & " Nodes, " & Str(nel) & " Triangles, " & Str(ngrup) & " Groups"
                Me.RadioButton3.Text = "No Lines"
                ' When line elements exist, the lines option replaces edges as the preselection.
                ' Its line count is nelka and its group count is fixed at 1.
                If nelka > 0 Then
                    Me.RadioButton1.Checked = False
                    Me.RadioButton3.Checked = True
                    Me.RadioButton2.Checked = False
                    Me.RadioButton3.Text = "Active Lines " & Str(neck) & " Nodes, " & Str(nelka) & " Lines, " & Str(1) & " Groups"
                End If
            End If
            ' From here the same button means START, and the dxf_infos flag sends the next click
            ' to the export branch.
            Me.Button1.Text = "START"
            dxf_infos = 1
        Else
            ' The mode follows the option the user leaves checked: parts 1, edges 2, lines 3.
            outside_modus = 1
            ' The tests run in order, so a checked RadioButton3 overrides RadioButton2, and mode 1
            ' stays only when neither of them is checked.
            If Me.RadioButton2.Checked Then outside_modus = 2
            If Me.RadioButton3.Checked Then outside_modus = 3
            ' outside_modus is not a field of this form, so it keeps its value after Close for
            ' dxf_sichern to read.
            Me.Close()
            dxf_export_sichern()
        End If
    End Sub

    ''' <summary>
    ''' Asks for the target path, starting in meansdxf, which dxf_sichern sets to the folder of the
    ''' previous save. On OK it stores the path in meansfile before dxf_sichern reads it. Cancel
    ''' leaves meansfile as it was and writes nothing.
    ''' </summary>
    Sub dxf_export_sichern()
        Dim filedlg As New SaveFileDialog
        With filedlg
            .FileName = "new.dxf"
            .CheckFileExists = False
            .CheckPathExists = True
            .DefaultExt = "*.dxf"
            .InitialDirectory = meansdxf
            .Filter = "DXF-File (*.dxf)|*.dxf|STL-ASCII-File (*.stl)|*.stl|OBJ-File (*.obj)|*.obj|All Files (*.*)|*.*"
            Dim res = .ShowDialog()
            ' Only Cancel aborts. Any other dialog result goes on to store the name and write the
            ' file.
            If res = Windows.Forms.DialogResult.Cancel Then Exit Sub
            meansfile = .FileName
            dxf_sichern()
        End With
    End Sub


    ''' <summary>
    ''' Closes the form first, then sets cadfilter to 4 before calling export_sichern, so that call
    ''' already sees the new value. Button3 does the same with 5.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Me.Close()
        cadfilter = 4
        export_sichern()

    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Me.Close()
        cadfilter = 5
        export_sichern()
    End Sub


    ''' <summary>
    ''' Writes meansfile as ASCII DXF. Every item is two lines, a group code and then its value. The
    ''' sections follow in the order HEADER, TABLES, BLOCKS, ENTITIES, then EOF. Points are din8
    ''' columns 1 to 3 of a point index, shifted by xe_z, ye_z and ze_z.
    ''' </summary>
    Sub dxf_sichern()
        Dim dateinam = meansfile
        Dim i, n4, p1, p2 As Integer
        Dim xx0, yy0, zz0 As Single

        ' Scans back for the last backslash (or slash, as Mono gives paths); the loop stops with i
        ' at its index, or at 0 if there is none.
        For i = Len(dateinam) - 1 To 1 Step -1
            If Mid(dateinam, i, 1) = "\" Or Mid(dateinam, i, 1) = "/" Then Exit For
        Next i
        ' Keeps the path up to and including the separator. For "C:\cad\a.dxf" the loop stops at i
        ' = 7, so meansdxf becomes "C:\cad\". The loop starts at Len - 1, so a separator in the
        ' final position is not tested.
        meansdxf = Mid(dateinam, 1, i)


        ' Runs before the DXF file is created, so it happens even if writing below fails.
        Form1.netzwerk_sichern()


        n4 = 0
        Dim file3 As New System.IO.FileInfo(dateinam)

        'write the dxf-file
        Dim writer3 As New System.IO.StreamWriter(dateinam)

        'write the header-section 1
        writer3.WriteLine("0")
        ' Constructing StreamWriter with a path creates the file or overwrites an existing one, so
        ' an older file of the same name is replaced.
        writer3.WriteLine("SECTION")
        writer3.WriteLine("2")
        writer3.WriteLine("HEADER")
        ' Each header variable is group 9 with its name, followed by its own value pairs. AC1009
        ' is the DXF version code this file declares.
        writer3.WriteLine("9")
        writer3.WriteLine("$ACADVER")
        writer3.WriteLine("1")
        writer3.WriteLine("AC1009")
        writer3.WriteLine("9")
        writer3.WriteLine("$INSBASE")
        writer3.WriteLine("10")
        writer3.WriteLine("0.0")
        writer3.WriteLine("20")
        writer3.WriteLine("0.0")
        writer3.WriteLine("30")
        writer3.WriteLine("0.0")
        writer3.WriteLine("9")
        ' Extents and limits are fixed literals and are not computed from the exported points.
        writer3.WriteLine("$EXTMIN")
        writer3.WriteLine("10")
        writer3.WriteLine("-140.0")
        writer3.WriteLine("20")
        writer3.WriteLine("180.0")
        writer3.WriteLine("30")
        writer3.WriteLine("0.0")
        writer3.WriteLine("9")
        writer3.WriteLine("$EXTMAX")
        writer3.WriteLine("10")
        writer3.WriteLine("850.0")
        writer3.WriteLine("20")
        writer3.WriteLine("580.0")
        writer3.WriteLine("30")
        writer3.WriteLine("0.0")
        writer3.WriteLine("9")
        writer3.WriteLine("$LIMMIN")
        writer3.WriteLine("10")
        writer3.WriteLine("25.0")
        writer3.WriteLine("20")
        writer3.WriteLine("35.0")
        writer3.WriteLine("9")
        writer3.WriteLine("$LIMMAX")
        writer3.WriteLine("10")
        writer3.WriteLine("220.0")
        writer3.WriteLine("20")
        writer3.WriteLine("140.0")
        writer3.WriteLine("9")
        ' Declares the code page of the text. Numbers written through Str always use a period as
        ' the decimal separator, whatever the system culture.
        writer3.WriteLine("$DWGCODEPAGE")
        writer3.WriteLine("3")
        writer3.WriteLine("dos850")
        writer3.WriteLine("0")
        writer3.WriteLine("ENDSEC")

        'write the table section 2
        'mit Layerliste
        writer3.WriteLine("0")
        writer3.WriteLine("SECTION")
        writer3.WriteLine("2")
        writer3.WriteLine("TABLES")
        writer3.WriteLine("0")
        writer3.WriteLine("TABLE")
        writer3.WriteLine("2")
        writer3.WriteLine("LAYER")
        ' Group 70 gives the entry count of the layer table, here 1. The single entry NETZEG1E
        ' gets flags 64, colour 7 and linetype CONTINUOUS.
        writer3.WriteLine("70")
        writer3.WriteLine("1")
        writer3.WriteLine("0")
        writer3.WriteLine("LAYER")
        writer3.WriteLine("2")
        writer3.WriteLine("NETZEG1E")
        writer3.WriteLine("70")
        writer3.WriteLine("64")
        writer3.WriteLine("62")
        writer3.WriteLine("7")
        writer3.WriteLine("6")
        writer3.WriteLine("CONTINUOUS")


        ' The VIEW and UCS tables are written with a count of 0 and no entries. APPID holds only
        ' the entry ACAD.
        writer3.WriteLine("0")
        writer3.WriteLine("ENDTAB")
        writer3.WriteLine("0")
        writer3.WriteLine("Table")
        writer3.WriteLine("2")
        writer3.WriteLine("VIEW")
        writer3.WriteLine("70")
        writer3.WriteLine("0")
        writer3.WriteLine("0")
        writer3.WriteLine("ENDTAB")
        writer3.WriteLine("0")
        writer3.WriteLine("Table")
        writer3.WriteLine("2")
        writer3.WriteLine("UCS")
        writer3.WriteLine("70")
        writer3.WriteLine("0")
        writer3.WriteLine("0")
        writer3.WriteLine("ENDTAB")
        writer3.WriteLine("0")
        writer3.WriteLine("Table")
        writer3.WriteLine("2")
        writer3.WriteLine("APPID")
        writer3.WriteLine("70")
        writer3.WriteLine("1")
        writer3.WriteLine("0")
        writer3.WriteLine("APPID")
        writer3.WriteLine("2")
        writer3.WriteLine("ACAD")
        writer3.WriteLine("70")
        writer3.WriteLine("0")
        writer3.WriteLine("0")
        writer3.WriteLine("ENDTAB")
        writer3.WriteLine("0")
        writer3.WriteLine("ENDSEC")
        'write the blocks-section 3
        writer3.WriteLine("0")
        writer3.WriteLine("SECTION")
        writer3.WriteLine("2")
        ' The blocks section is written empty, since every entity goes directly into ENTITIES.
        writer3.WriteLine("BLOCKS")
        writer3.WriteLine("0")
        writer3.WriteLine("ENDSEC")
        'write the entities section 4
        writer3.WriteLine("0")
        writer3.WriteLine("SECTION")
        writer3.WriteLine("2")
        writer3.WriteLine("ENTITIES")

        ' Parts mode: each triangle i becomes three LINE entities along its sides, point 1 to 2, 2
        ' to 3 and 3 to 1, with the point indices taken from in7.
        If outside_modus = 1 Then
            ' In edge mode this call runs before the loop, so nel, in7 and din8 are read only
            ' after it returns.
            If kantenmodell_modus = 1 Then knotenmodus.original_model_return()
            For i = 1 To nel
                ' Triangles whose in5 entry in column 4 is -1 produce no lines at all.
                If in5(Module1.le(i), 4) = -1 Then Continue For 'is ignored
                p1 = in7(i, 1)
                p2 = in7(i, 2)
                n4 = Module1.le(i)
                xx0 = din8(p1, 1) + xe_z
                yy0 = din8(p1, 2) + ye_z
                zz0 = din8(p1, 3) + ze_z

                writer3.WriteLine("0")
                writer3.WriteLine("LINE")
                writer3.WriteLine("8")
                ' The first side goes on layer Str(n4), so n4 = 3 gives " 3". The other two sides
                ' of the same triangle are written with "NETZ EG=  3".
                writer3.WriteLine(Str(n4))
                writer3.WriteLine("10")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("20")
                writer3.WriteLine(Str(yy0))
                writer3.WriteLine("30")
                writer3.WriteLine(Str(zz0))

                xx0 = din8(p2, 1) + xe_z
                yy0 = din8(p2, 2) + ye_z
                zz0 = din8(p2, 3) + ze_z
                writer3.WriteLine("11")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("21")
                writer3.WriteLine(Str(yy0))
                ' The end Z (group 31) is left out when it is zero, while the start Z (group 30)
                ' is always written. DXF readers take a missing coordinate as 0.
                If zz0 <> 0 Then
                    writer3.WriteLine("31")
                    writer3.WriteLine(Str(zz0))
                End If

                p1 = in7(i, 2)
                p2 = in7(i, 3)
                n4 = Module1.le(i)
                xx0 = din8(p1, 1) + xe_z
                yy0 = din8(p1, 2) + ye_z
                zz0 = din8(p1, 3) + ze_z

                writer3.WriteLine("0")
                writer3.WriteLine("LINE")
                writer3.WriteLine("8")
                writer3.WriteLine("NETZ EG= " & Str(n4))
                writer3.WriteLine("10")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("20")
                writer3.WriteLine(Str(yy0))
                writer3.WriteLine("30")
                writer3.WriteLine(Str(zz0))
                xx0 = din8(p2, 1) + xe_z
                yy0 = din8(p2, 2) + ye_z
                zz0 = din8(p2, 3) + ze_z
                writer3.WriteLine("11")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("21")
                writer3.WriteLine(Str(yy0))
                If zz0 <> 0 Then
                    writer3.WriteLine("31")
                    writer3.WriteLine(Str(zz0))
                End If

                p1 = in7(i, 3)
                p2 = in7(i, 1)
                n4 = Module1.le(i)
                xx0 = din8(p1, 1) + xe_z
                yy0 = din8(p1, 2) + ye_z
                zz0 = din8(p1, 3) + ze_z

                writer3.WriteLine("0")
                writer3.WriteLine("LINE")
                writer3.WriteLine("8")
                writer3.WriteLine("NETZ EG= " & Str(n4))
                writer3.WriteLine("10")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("20")
                writer3.WriteLine(Str(yy0))
                writer3.WriteLine("30")
                writer3.WriteLine(Str(zz0))
                xx0 = din8(p2, 1) + xe_z
                yy0 = din8(p2, 2) + ye_z
                zz0 = din8(p2, 3) + ze_z
                writer3.WriteLine("11")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("21")
                writer3.WriteLine(Str(yy0))
                If zz0 <> 0 Then
                    writer3.WriteLine("31")
                    writer3.WriteLine(Str(zz0))
                End If
            Next i
        End If


        If outside_modus = 2 Then
            ' With no edge lines (nelka = 0) this loop writes nothing and only the triangle
            ' outlines below appear.
            For i = 1 To nelka
                ' Each in7ka row holds the start and end point index of one line element. Every
                ' line is written here without a skip test.
                p1 = in7ka(i, 1)
                p2 = in7ka(i, 2)
                n4 = 1 '1.layer
                xx0 = din8(p1, 1) + xe_z
                yy0 = din8(p1, 2) + ye_z
                zz0 = din8(p1, 3) + ze_z

                writer3.WriteLine("0")
                writer3.WriteLine("LINE")
                ' The layer and style groups depend on autocad_version. Version 14 writes layer
                ' "1". Version 2000 writes handle 1, layer "0", linetype BYLAYER and colour 256.
                ' Any other value writes no layer group, so readers fall back to their default
                ' layer.
                If autocad_version = 14 Then
                    writer3.WriteLine("8")
                    writer3.WriteLine("1")
                End If
                '----------------------------------------------
                If autocad_version = 2000 Then
                    writer3.WriteLine("5")
                    writer3.WriteLine("1")
                    writer3.WriteLine("8")
                    writer3.WriteLine("0")
                    writer3.WriteLine("6")
                    writer3.WriteLine("BYLAYER")
                    writer3.WriteLine("62")
                    writer3.WriteLine("256")
                End If
                '----------------------------------------------
                writer3.WriteLine("10")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("20")
                writer3.WriteLine(Str(yy0))
                writer3.WriteLine("30")
                writer3.WriteLine(Str(zz0))

                xx0 = din8(p2, 1) + xe_z
                yy0 = din8(p2, 2) + ye_z
                zz0 = din8(p2, 3) + ze_z
                writer3.WriteLine("11")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("21")
                writer3.WriteLine(Str(yy0))
                If zz0 <> 0 Then
                    writer3.WriteLine("31")
                    writer3.WriteLine(Str(zz0))
                End If
            Next i

        End If

        ' In edge mode the face outlines from kfl are added on top of the edge lines, one LINE per
        ' side of each of the nfla faces, with the same in5 skip test as parts mode.
        If outside_modus = 2 And kantenmodell_modus = 1 Then
            Dim layer As Integer = 23
            ' With n4 = 1 the first two sides go on layer " 1" and the third on "NETZ EG=  1".
            n4 = 1 'kopie layer
            For i = 1 To nfla
                If in5(le(i), 4) = -1 Then Continue For
                p1 = kfl(i, 1)
                p2 = kfl(i, 2)
                xx0 = din8(p1, 1) + xe_z
                yy0 = din8(p1, 2) + ye_z
                zz0 = din8(p1, 3) + ze_z
                writer3.WriteLine("0")
                writer3.WriteLine("LINE")
                writer3.WriteLine("8")
                writer3.WriteLine(Str(n4))
                writer3.WriteLine("10")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("20")
                writer3.WriteLine(Str(yy0))
                writer3.WriteLine("30")
                writer3.WriteLine(Str(zz0))
                xx0 = din8(p2, 1) + xe_z
                yy0 = din8(p2, 2) + ye_z
                zz0 = din8(p2, 3) + ze_z
                writer3.WriteLine("11")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("21")
                writer3.WriteLine(Str(yy0))
                If zz0 <> 0 Then
                    writer3.WriteLine("31")
                    writer3.WriteLine(Str(zz0))
                End If
                p1 = kfl(i, 2)
                p2 = kfl(i, 3)
                xx0 = din8(p1, 1) + xe_z
                yy0 = din8(p1, 2) + ye_z
                zz0 = din8(p1, 3) + ze_z


                writer3.WriteLine("0")
                writer3.WriteLine("LINE")
                writer3.WriteLine("8")
                writer3.WriteLine(Str(n4))
                writer3.WriteLine("10")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("20")
                writer3.WriteLine(Str(yy0))
                writer3.WriteLine("30")
                writer3.WriteLine(Str(zz0))
                xx0 = din8(p2, 1) + xe_z
                yy0 = din8(p2, 2) + ye_z
                zz0 = din8(p2, 3) + ze_z
                writer3.WriteLine("11")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("21")
                writer3.WriteLine(Str(yy0))
                If zz0 <> 0 Then
                    writer3.WriteLine("31")
                    writer3.WriteLine(Str(zz0))
                End If
                p1 = kfl(i, 3)
                p2 = kfl(i, 1)
                xx0 = din8(p1, 1) + xe_z
                yy0 = din8(p1, 2) + ye_z
                zz0 = din8(p1, 3) + ze_z


                writer3.WriteLine("0")
                writer3.WriteLine("LINE")
                writer3.WriteLine("8")
                writer3.WriteLine("NETZ EG= " & Str(n4))
                writer3.WriteLine("10")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("20")
                writer3.WriteLine(Str(yy0))
                writer3.WriteLine("30")
                writer3.WriteLine(Str(zz0))
                xx0 = din8(p2, 1) + xe_z
                yy0 = din8(p2, 2) + ye_z
                zz0 = din8(p2, 3) + ze_z
                writer3.WriteLine("11")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("21")
                writer3.WriteLine(Str(yy0))
                If zz0 <> 0 Then
                    writer3.WriteLine("31")
                    writer3.WriteLine(Str(zz0))
                End If


            Next i
        End If

        ' The lines option writes entities only when kantenmodell_modus is 1. Otherwise the
        ' ENTITIES section stays empty and the file holds only the header and tables.
        If outside_modus = 3 And kantenmodell_modus = 1 Then
            For i = 1 To nelka
                ' The same line element loop as the edges option, with the same version-dependent
                ' layer groups.
                p1 = in7ka(i, 1)
                p2 = in7ka(i, 2)
                n4 = 1 '1.layer
                xx0 = din8(p1, 1) + xe_z
                yy0 = din8(p1, 2) + ye_z
                zz0 = din8(p1, 3) + ze_z

                writer3.WriteLine("0")
                writer3.WriteLine("LINE")
                If autocad_version = 14 Then
                    writer3.WriteLine("8")
                    writer3.WriteLine("1")
                End If
                '----------------------------------------------
                If autocad_version = 2000 Then
                    writer3.WriteLine("5")
                    writer3.WriteLine("1")
                    writer3.WriteLine("8")
                    writer3.WriteLine("0")
                    writer3.WriteLine("6")
                    writer3.WriteLine("BYLAYER")
                    writer3.WriteLine("62")
                    writer3.WriteLine("256")
                End If
                '----------------------------------------------
                writer3.WriteLine("10")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("20")
                writer3.WriteLine(Str(yy0))
                writer3.WriteLine("30")
                writer3.WriteLine(Str(zz0))

                xx0 = din8(p2, 1) + xe_z
                yy0 = din8(p2, 2) + ye_z
                zz0 = din8(p2, 3) + ze_z
                writer3.WriteLine("11")
                writer3.WriteLine(Str(xx0))
                writer3.WriteLine("21")
                writer3.WriteLine(Str(yy0))
                If zz0 <> 0 Then
                    writer3.WriteLine("31")
                    writer3.WriteLine(Str(zz0))
                End If
            Next i
        End If


        'write the closing section 5
        writer3.WriteLine("0")
        ' This ENDSEC closes the ENTITIES section opened before the mode branches, and EOF ends
        ' the file.
        writer3.WriteLine("ENDSEC")
        writer3.WriteLine("0")
        writer3.WriteLine("EOF")

        ' Close flushes the buffered text to disk and releases the file. Until then the file on
        ' disk can be incomplete.
        writer3.Close()
    End Sub
    ''' <summary>
    ''' Closes without exporting. outside_modus, meansfile and cadfilter are left unchanged.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    Private Sub dxf_save_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
