Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The converter (002) through its own handlers: the start (Form4 to Form3), the serial read, each
''' conversion job (Setting in Form5, Convert in Form3), the caller run and the kmus stand-in, on a
''' faceted STEP file with two coloured faces (red quad, blue triangle).
''' </summary>
Public Class ConverterTests
    Implements IDisposable

    ''' <summary>
    ''' The converter's assembly, reached through Form4's type; Std needs it to find the generated
    ''' My.MyProject class, which is not public.
    ''' </summary>
    Private Shared ReadOnly Conv As Assembly = GetType(StepViewer.Form4).Assembly
    ''' <summary>
    ''' Field initializers run before the constructor body, so kultur and ordner keep the culture
    ''' and folder from before New changes them, and Dispose puts them back.
    ''' </summary>
    Private ReadOnly kultur As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly ordner As String = Directory.GetCurrentDirectory()

    ''' <summary>
    ''' The file has five points. Loop #6 is the unit square in z = 0 and loop #7 the triangle
    ''' (0,0,0), (0,0,1), (1,0,0). #37 colours the whole brep #13 red, and #47 overrides face #11
    ''' with blue. The tests therefore expect 3 triangles, 5 nodes and 2 colours.
    ''' </summary>
    Friend Const StepDatei As String = "ISO-10303-21;" & vbLf & "HEADER;" & vbLf & "FILE_SCHEMA(('CONFIG_CONTROL_DESIGN'));" & vbLf & "ENDSEC;" & vbLf & "DATA;
#1=CARTESIAN_POINT('',(0.,0.,0.));
#2=CARTESIAN_POINT('',(1.,0.,0.));
#3=CARTESIAN_POINT('',(1.,1.,0.));
#4=CARTESIAN_POINT('',(0.,1.,0.));
#5=CARTESIAN_POINT('',(0.,0.,1.));
#6=POLY_LOOP('',(#1,#2,#3,#4));
#7=POLY_LOOP('',(#1,#5,#2));
#8=FACE_OUTER_BOUND('',#6,.T.);
#9=FACE_OUTER_BOUND('',#7,.T.);
#10=FACE_SURFACE('',(#8),#20,.T.);
#11=FACE_SURFACE('',(#9),#20,.T.);
#12=CLOSED_SHELL('',(#10,#11));
#13=FACETED_BREP('',#12);
#20=PLANE('',#21);
#21=AXIS2_PLACEMENT_3D('',#1,$,$);
#30=COLOUR_RGB('',1.,0.,0.);
#31=FILL_AREA_STYLE_COLOUR('',#30);
#32=FILL_AREA_STYLE('',(#31));
#33=SURFACE_STYLE_FILL_AREA(#32);
#34=SURFACE_SIDE_STYLE('',(#33));
#35=SURFACE_STYLE_USAGE(.BOTH.,#34);
#36=PRESENTATION_STYLE_ASSIGNMENT((#35));
#37=STYLED_ITEM('',(#36),#13);
#40=COLOUR_RGB('',0.,0.,1.);
#41=FILL_AREA_STYLE_COLOUR('',#40);
#42=FILL_AREA_STYLE('',(#41));
#43=SURFACE_STYLE_FILL_AREA(#42);
#44=SURFACE_SIDE_STYLE('',(#43));
#45=SURFACE_STYLE_USAGE(.BOTH.,#44);
#46=PRESENTATION_STYLE_ASSIGNMENT((#45));
#47=STYLED_ITEM('',(#46),#11);
ENDSEC;
END-ISO-10303-21;
"

    ''' <summary>
    ''' Kept as BaseDirectory and joined by plain concatenation, such as Prog &amp; "kmus.exe", to
    ''' build the same path the converter looks up.
    ''' </summary>
    Private Shared ReadOnly Prog As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' xUnit makes a new instance for each Fact and disposes it afterwards, so this setup and
    ''' Dispose bracket every test.
    ''' </summary>
    Public Sub New()
        ' The licence code parses its stored dates as d.M.y, as on the German systems it was written for.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        ' Relative file names that the converter opens, such as setting.dat, resolve against
        ' BinDir from here on.
        Directory.SetCurrentDirectory(BinDir)
        ' kmus.exe is looked up beside the program, at BaseDirectory & "kmus.exe" (in the test run the
        ' test folder, given without its closing separator).
        File.Copy(Path.Combine(BinDir, "kmus.exe"), Prog & "kmus.exe", True)
        ' Module2's fields are shared for the whole AppDomain, so each test starts from these
        ' values and not from what the previous test left.
        StepViewer.Module2.wert55 = 0
        StepViewer.Module2.infobox = 0
        ' The Start test sets itim to 0 only while it waits for Form3, then puts it back to -1.
        StepViewer.Module2.itim = -1
        StepViewer.Module2.pfadname_viewer = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = kultur
        Directory.SetCurrentDirectory(ordner)
    End Sub

    ' The converter's default form instance (My.Forms.name), the one its own code uses.
    Private Shared Function Std(name As String) As Form
        ' MyProject.Forms is a non-public Shared property, so it is read with no instance. The
        ' form is then fetched by its name as a property of that object.
        Dim forms = Conv.GetType("StepViewer.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty(name).GetValue(forms), Form)
    End Function

    Private Shared Function Ctl(f As Form, name As String) As Control
        ' Searches nested containers too and takes the first match; a name that is not found
        ' throws on the (0) index.
        Return f.Controls.Find(name, True)(0)
    End Function

    Private Shared Sub Klick(f As Form, handler As String)
        ' Calls the private handler directly with the form as sender, because setting properties
        ' in code does not raise Click. GetMethod only finds handlers declared on the form's own
        ' runtime type.
        f.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
    End Sub

    ' Runs act, closing the message boxes it shows; fails with their texts.
    Private Shared Sub OhneMeldung(act As Action)
        Dim texte As New List(Of String)
        ' A Windows Forms timer ticks only while messages are pumped. That happens inside the
        ' modal loop of a message box that act opens, which is when the box must be closed.
        Dim t As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' OpenForms is copied with ToList first, because closing a form
                               ' changes the collection during the loop.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       ' Reads the text from the private field of the message box
                                       ' form of Mono's Windows Forms, so the failure can name
                                       ' what was shown.
                                       texte.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        ' With no message box the test passes. Otherwise the failure lists every text, joined by "
        ' | ".
        Assert.True(texte.Count = 0, String.Join(" | ", texte))
    End Sub

    Private Shared Sub Warten(bis As Func(Of Boolean))
        Dim sw = Stopwatch.StartNew()
        ' Polls for up to 5 seconds, pumping messages so timers and Show can run. A timeout does
        ' not fail here; the caller's assertions decide.
        Do Until bis() OrElse sw.ElapsedMilliseconds > 5000
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Setting (Form5): the format's radio button and the ticked boxes, OK; then the STEP file in Form3
    ''' and its Convert button. Returns the lines of the output file.
    ''' </summary>
    Private Shared Function Umwandeln(radio As String, ParamArray boxen As String()) As String()
        Dim f3 = Std("Form3")
        ' A fresh folder per call keeps the output files of different tests apart.
        Dim stp = Path.Combine(NewTempDir(), "zwei.stp")
        File.WriteAllText(stp, StepDatei)
        ' Only a starting name; after Setting's OK the tests find it ending in CAD.MUP, CAD.OBJ,
        ' CAD.STL or CAD.DXF according to the radio button.
        StepViewer.Module2.cad_file_output = stp & ".mup"
        Dim f5 = Std("Form5")
        f5.Show()
        CType(Ctl(f5, radio), RadioButton).Checked = True
        ' Checked is set first and the Click handler is invoked afterwards, because the handler
        ' may read the button state.
        Klick(f5, radio & "_Click")
        For Each b In boxen
            CType(Ctl(f5, b), CheckBox).Checked = True
        Next
        Klick(f5, "Button1_Click")
        Ctl(f3, "TextBox2").Text = stp
        OhneMeldung(Sub() Klick(f3, "Button2_Click"))
        ' Convert reports the output path it used in TextBox1, which must match the shared field
        ' that is read back next.
        Assert.Equal(StepViewer.Module2.cad_file_output, Ctl(f3, "TextBox1").Text)
        Return File.ReadAllLines(StepViewer.Module2.cad_file_output)
    End Function

    <Fact>
    Public Sub Start_AcceptsLicenceAndOpensForm3()
        ' These are the default instances, the same objects in every test of this AppDomain, so
        ' each test hides what it shows.
        Dim f4 = Std("Form4"), f3 = Std("Form3")
        f4.Show()
        ' The test runner's own arguments made this a caller start; the user starts it plainly.
        StepViewer.Module2.wert55 = 0
        StepViewer.Module2.wert5 = 0
        StepViewer.Module2.itim = 0
        Warten(Function() f3.Visible)
        StepViewer.Module2.itim = -1
        ' A code of 0 is taken as the accepted licence, and Button1 then reads START.
        Assert.Equal(0, StepViewer.Module2.activation_code)
        Assert.Equal("START", Ctl(f4, "Button1").Text)
        Assert.True(f3.Visible)
        Assert.False(f4.Visible)
        f3.Hide()
    End Sub

    <Fact>
    Public Sub SettingDat_EqualsInPathsBecomeSpaces()
        ' setting.dat in the program folder: code, input, output, viewer program.
        File.WriteAllLines(Path.Combine(Prog, "setting.dat"), {"0", "/a=b/in.stp", "/c=d/out.mup", ""})
        StepViewer.Module2.wert5 = 0
        ' CallByName binds late by name, so activate_einladen runs exactly as Form4 itself would
        ' call it.
        CallByName(Std("Form4"), "activate_einladen", CallType.Method)
        Assert.Equal("/a b/in.stp", StepViewer.Module2.cad_file_input)
        Assert.Equal("/c d/out.mup", StepViewer.Module2.cad_file_output)
    End Sub

    <Fact>
    Public Sub NummerLesen_ShowsVolumeSerialDividedByKbl()
        Dim f4 = Std("Form4")
        ' The serial of "/" (statvfs f_fsid, low half), which `stat -f` prints as its first half.
        Dim p = Process.Start(New ProcessStartInfo("stat", "-f -c %i /") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim hex = p.StandardOutput.ReadToEnd().Trim()
        p.WaitForExit()
        ' Takes all but the last 8 hex digits, and the leading "0" keeps a short output parseable.
        ' The UInt32 bits are then read as Int32, so "ffffffff00000001" gives "ffffffff",
        ' 4294967295 and finally -1.
        Dim serial = BitConverter.ToInt32(BitConverter.GetBytes(Convert.ToUInt32("0" & hex.Substring(0, Math.Max(0, hex.Length - 8)), 16)), 0)
        StepViewer.Module2.itage_wird_genommen = 30
        StepViewer.Module2.kbl2 = 14
        CallByName(f4, "nummer_lesen", CallType.Method)
        Assert.Equal(serial, StepViewer.Module2.wert_s)
        Assert.Equal(3, StepViewer.Module2.kbl)
        ' CInt rounds serial / 3 to the nearest even on halves; for example a serial of 10 shows
        ' "3".
        Assert.Equal(CInt(serial / 3).ToString(), Ctl(f4, "lblSerialNumber").Text)
    End Sub

    <Fact>
    Public Sub Convert_Mup_OneShel3GroupPerColour()
        Dim z = Umwandeln("RadioButton1")
        Assert.EndsWith("CAD.MUP", StepViewer.Module2.cad_file_output)
        Assert.Equal({"$NGR", "ANZAHL ELEMENTE: 3", "ANZAHL ELEMENTGRUPPEN: 2"}, z.Take(3))
        ' The element type sits in columns 24–31 and the colour in 57–71, written as R·65536 +
        ' G·256 + B. Red is 255·65536 = 16711680 and blue is 255.
        Assert.Equal({"SHEL3", "16711680", "SHEL3", "255"}, {Mid(z(5), 24, 8).Trim(), Mid(z(5), 57, 15).Trim(), Mid(z(6), 24, 8).Trim(), Mid(z(6), 57, 15).Trim()})
        Dim ekn = Array.IndexOf(z, "$EKN")
        ' Group 1 (red) holds the quad's two triangles, group 2 the blue one; nodes are shared.
        Assert.Equal({"1 1 2 3", "1 1 3 4", "2 1 5 2"}, z.Skip(ekn + 3).Take(3).Select(Function(r) Val(Mid(r, 7, 4)) & " " & Val(Mid(r, 12, 6)) & " " & Val(Mid(r, 19, 6)) & " " & Val(Mid(r, 26, 6))))
        Dim coor = Array.IndexOf(z, "$COOR")
        Assert.Contains("GESAMTKNOTEN:  5", z(coor + 1))
        ' Node lines start eight lines after $COOR, so coor + 9 is node 5, the point (0,0,1).
        Assert.Equal({0.0, 0.0, 1.0}, {Val(Mid(z(coor + 9), 17, 14)), Val(Mid(z(coor + 9), 32, 14)), Val(Mid(z(coor + 9), 47, 14))})
        Assert.Equal("-ENDE-", z.Last())
    End Sub

    <Fact>
    Public Sub Convert_Obj_WithRuntimeInfoWindow()
        ' Ticking CheckBox1 in Setting makes the conversion open the laufzeit_infos window, which
        ' is checked below.
        Dim z = Umwandeln("RadioButton2", "CheckBox1")
        Assert.EndsWith("CAD.OBJ", StepViewer.Module2.cad_file_output)
        Assert.Equal(5, z.Count(Function(l) l.StartsWith("v ")))
        ' OBJ groups are named after the 0–255 colour values, and faces use 1-based vertex numbers
        ' shared across groups.
        Assert.Equal({"g farbe_255_0_0", "f 1 2 3", "f 1 3 4", "g farbe_0_0_255", "f 1 5 2"}, z.Where(Function(l) l.StartsWith("g ") Or l.StartsWith("f ")))
        Dim info = Std("laufzeit_infos")
        Assert.True(info.Visible)
        Assert.Contains("3 triangles, 5 nodes, 2 colours", Ctl(info, "TextBox1").Text)
        info.Hide()
    End Sub

    <Fact>
    Public Sub Convert_StlAscii()
        Dim z = Umwandeln("RadioButton3")
        Assert.EndsWith("CAD.STL", StepViewer.Module2.cad_file_output)
        Assert.Equal("solid CAD", z.First())
        Assert.Equal("endsolid CAD", z.Last())
        Assert.Equal(3, z.Count(Function(l) l.Contains("outer loop")))
        Assert.Equal("facet normal 0.0000000E+00 0.0000000E+00 1.0000000E+00", z(1).Trim())
        Assert.Equal("vertex 1.0000000E+00 1.0000000E+00 0.0000000E+00", z(5).Trim())
    End Sub

    <Fact>
    Public Sub Convert_Dxf_OneLayerPerColour()
        Dim z = Umwandeln("RadioButton9")
        Assert.EndsWith("CAD.DXF", StepViewer.Module2.cad_file_output)
        Dim faces = Enumerable.Range(0, z.Length).Where(Function(i) z(i) = "3DFACE").ToList()
        Assert.Equal(3, faces.Count)
        ' In DXF the line after "3DFACE" is group code 8, so i + 2 is the face's layer name.
        Assert.Equal({"FARBE_255_0_0", "FARBE_255_0_0", "FARBE_0_0_255"}, faces.Select(Function(i) z(i + 2)))
        ' One "LAYER" line belongs to the table header; the rest are one per layer.
        Assert.Equal(2, z.Count(Function(l) l = "LAYER") - 1)
        Assert.Equal("EOF", z.Last())
    End Sub

    <Fact>
    Public Sub Dxf_ColoursWithinToleranceShareALayer()
        Dim f3 = Std("Form3")
        Dim dir = NewTempDir()
        ' Each line holds nine coordinates and then RGB. The four distinct corners give 4 nodes,
        ' and the first two colours differ slightly, by 5 in R and 10 in G.
        File.WriteAllLines(Path.Combine(dir, "file.txt"), {"0 0 0 1 0 0 0 1 0 250 0 0", "0 0 0 1 0 0 0 0 1 255 10 0", "0 0 0 0 1 0 0 0 1 0 0 255"})
        StepViewer.Module2.toleranz_farben_dxf = 0.1
        Dim info = CallByName(f3, "file_txt_umwandeln", CallType.Method, Path.Combine(dir, "file.txt"), Path.Combine(dir, "a.dxf"), 5)
        Assert.EndsWith("3 triangles, 4 nodes, 2 colours written to " & Path.Combine(dir, "a.dxf"), CStr(info))
        ' At 0.01 the two reds no longer fall within the tolerance and each gets its own layer.
        StepViewer.Module2.toleranz_farben_dxf = 0.01
        info = CallByName(f3, "file_txt_umwandeln", CallType.Method, Path.Combine(dir, "file.txt"), Path.Combine(dir, "a.dxf"), 5)
        Assert.Contains("3 colours", CStr(info))
    End Sub

    <Fact>
    Public Sub Dxf_BeforeSettingIsOpened_ColoursWithinModerateShareALayer()
        ' A fresh start (own AppDomain), Setting not opened: Convert a red and a near red to DXF.
        Dim d = AppDomain.CreateDomain("Start", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            d.DoCallBack(AddressOf DxfOhneSetting)
            ' The red and the near red (1, 0.05, 0) end up on a single layer under the starting
            ' tolerance.
            Assert.Equal(1, CType(d.GetData("z"), String()).Count(Function(l) l = "LAYER") - 1)
        Finally
            AppDomain.Unload(d)
        End Try
    End Sub

    Private Shared Sub DxfOhneSetting()
        Dim f3 = Std("Form3"), stp = Path.Combine(NewTempDir(), "a.stp")
        File.WriteAllText(stp, StepDatei.Replace("COLOUR_RGB('',0.,0.,1.)", "COLOUR_RGB('',1.,.05,0.)"))
        Ctl(f3, "TextBox2").Text = stp
        ' Setting is never opened here, so the output name is put straight into Form3's box.
        Ctl(f3, "TextBox1").Text = stp & ".dxf"
        OhneMeldung(Sub() Klick(f3, "Button2_Click"))
        AppDomain.CurrentDomain.SetData("z", File.ReadAllLines(stp & ".dxf"))
    End Sub

    <Fact>
    Public Sub OnlyFileTxt_SkipsStep1()
        ' file.txt beside the program, a green triangle; the STEP file named does not exist.
        File.WriteAllLines(Prog & "file.txt", {"0 0 0 2 0 0 0 2 0 0 255 0"})
        Dim f3 = Std("Form3")
        Dim f5 = Std("Form5")
        StepViewer.Module2.cad_file_output = "x.mup"
        f5.Show()
        CType(Ctl(f5, "CheckBox2"), CheckBox).Checked = True
        Klick(f5, "Button1_Click")
        ' Ticking CheckBox2 sets infobox to 2, the mode in which Convert reads file.txt and needs
        ' no STEP input.
        Assert.Equal(2, StepViewer.Module2.infobox)
        Ctl(f3, "TextBox2").Text = Path.Combine(NewTempDir(), "fehlt.stp")
        OhneMeldung(Sub() Klick(f3, "Button2_Click"))
        Dim z = File.ReadAllLines(StepViewer.Module2.cad_file_output)
        Assert.Equal("ANZAHL ELEMENTE: 1", z(1))
        Assert.Equal("65280", Mid(z(5), 57, 15).Trim())
    End Sub

    <Fact>
    Public Sub CallerRun_WritesMupThenMup3Txt()
        ' As the viewer's steploader_starten starts it: from the shared folder, spaces written as "=".
        Dim dir = NewTempDir()
        ' The space in the name is what the "=" in the argument below must be turned back into.
        File.WriteAllText(Path.Combine(dir, "Zwei Teile.STP"), StepDatei)
        Dim mup = Path.Combine(dir, "mup", "cad.mup")
        Dim setting = Path.Combine(BinDir, "setting.dat")
        ' The run rewrites setting.dat, so its bytes are kept here and restored in Finally.
        Dim alt = File.ReadAllBytes(setting)
        Try
            ' The program name is quoted because it contains a space. The arguments are the input,
            ' with "=" for its space, and the output path.
            Dim psi As New ProcessStartInfo("mono", """StepViewer Converter.exe"" " & Path.Combine(dir, "Zwei=Teile.STP") & " " & mup) With {
                .UseShellExecute = False, .WorkingDirectory = BinDir}
            psi.EnvironmentVariables("LANG") = "de_DE.UTF-8"
            ' MONO_IOMAP=all lets Mono match paths regardless of case and separator, and LANG
            ' gives the de-DE culture the constructor sets for in-process runs.
            psi.EnvironmentVariables("MONO_IOMAP") = "all"
            Dim p = Process.Start(psi)
            Assert.True(p.WaitForExit(60000))
            Assert.True(File.Exists(Path.Combine(BinDir, "mup3.txt")))
            ' The viewer loads line 3 of setting.dat.
            Assert.Equal(mup, File.ReadAllLines(setting)(2))
            Dim z = File.ReadAllLines(mup)
            Assert.Equal({"$NGR", "ANZAHL ELEMENTE: 3", "ANZAHL ELEMENTGRUPPEN: 2"}, z.Take(3))
        Finally
            ' Restores setting.dat and removes the converter's files from BinDir even when an
            ' assertion above fails.
            File.WriteAllBytes(setting, alt)
            File.Delete(Path.Combine(BinDir, "mup3.txt"))
            File.Delete(Path.Combine(BinDir, "file.txt"))
        End Try
    End Sub
End Class
