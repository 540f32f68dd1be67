Imports System.Reflection
Imports System.Threading
Imports M = StepViewer.Module1

''' <summary>
''' The viewer's STEP import as the user runs it: File > Import (STEP preselected), the
''' file picked, Load File; stepinterface.steploader_starten runs "StepViewer Converter.exe" from the
''' program folder bin/, waits for its mup3.txt and loads the model named in line 3 of setting.dat.
''' </summary>
Public Class StepImportTests
    Private ReadOnly dir As String = Einrichten()

    ' Two triangles on four nodes, each a POLY_LOOP face with its colour: red, then blue.
    Private Const StepDatei As String = "ISO-10303-21;
DATA;
#1=CARTESIAN_POINT('',(0.,0.,0.));
#2=CARTESIAN_POINT('',(4.,0.,0.));
#3=CARTESIAN_POINT('',(0.,3.,0.));
#4=CARTESIAN_POINT('',(4.,3.,2.));
#5=FACE_SURFACE('',(#7),$,.T.);
#6=FACE_SURFACE('',(#8),$,.T.);
#7=FACE_OUTER_BOUND('',#9,.T.);
#8=FACE_OUTER_BOUND('',#10,.T.);
#9=POLY_LOOP('',(#1,#2,#3));
#10=POLY_LOOP('',(#2,#4,#3));
#11=STYLED_ITEM('',(#13),#5);
#12=STYLED_ITEM('',(#14),#6);
#13=COLOUR_RGB('',1.,0.,0.);
#14=COLOUR_RGB('',0.,0.,1.);
ENDSEC;
END-ISO-10303-21;
"

    <Fact>
    Public Sub StepImport_RunsTheConverterInBinAndLoadsItsModel()
        ' The default folders as the viewer names them (Form1.2.vb).
        Directory.CreateDirectory(dir & "/STEP")
        Directory.CreateDirectory(dir & "/MUP")
        File.WriteAllText(dir & "/STEP/zwei.stp", StepDatei)
        M.meansstep = dir & "\STEP\"
        M.meansstruktur = dir & "\MUP\"
        ' The program runs from bin/: its folder (BaseDirectory) is bin/ while the import runs.
        Dim setup = CType(GetType(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(AppDomain.CurrentDomain), AppDomainSetup)
        Dim basis = setup.ApplicationBase
        Dim cwd = Directory.GetCurrentDirectory()
        Dim setting = Path.Combine(BinDir, "setting.dat")
        Dim alt = File.ReadAllBytes(setting)
        ' steploader_starten waits for mup3.txt without end: after a minute the test ends the
        ' converter and writes it.
        Dim konverter = CType(GetType(StepViewer.stepinterface).GetField("proc", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Std("stepinterface")), Process)
        Dim fertig As New ManualResetEvent(False)
        Dim zuLange = False
        Dim wache As New Thread(Sub()
                                    If fertig.WaitOne(60000) Then Exit Sub
                                    zuLange = True
                                    Try
                                        konverter.Kill()
                                    Catch
                                    End Try
                                    File.WriteAllText(Path.Combine(BinDir, "mup3.txt"), "")
                                End Sub)
        Dim meldungen As List(Of String)
        setup.ApplicationBase = BinDir & "/"
        Try
            wache.Start()
            Klick(F1.RibbonButton6)
            Dim imp = CType(Std("import"), StepViewer.import)
            Assert.True(imp.RadioButton3.Checked)
            imp.lstFiles.SelectedItem = imp.lstFiles.Items.Cast(Of Object).First(Function(x) CStr(x).EndsWith("zwei.stp"))
            meldungen = MitMeldungen(Sub() imp.Button1.PerformClick())
        Finally
            fertig.Set()
            setup.ApplicationBase = basis
            ChDir(cwd)
            File.WriteAllBytes(setting, alt)
            For Each f In {"mup3.txt", "file.txt", "setting1.dat"}
                File.Delete(Path.Combine(BinDir, f))
            Next
        End Try
        Assert.False(zuLange, "no mup3.txt from the converter")
        Assert.Empty(meldungen)
        Assert.Equal(dir & "/MUP/cad.mup", M.meansdatei.Replace("\", "/"))
        Assert.Equal({4, 2, 2, 2}, {M.neck, M.nel, M.nfla, M.ngrup})
        Assert.Equal({4.0F, 3.0F, 2.0F}, {M.din8(4, 1) + M.xe_z, M.din8(4, 2) + M.ye_z, M.din8(4, 3) + M.ze_z})
        Assert.Equal({2, 4, 3}, {M.in7(2, 1), M.in7(2, 2), M.in7(2, 3)})
        Assert.Equal({1, 2}, {M.le(1), M.le(2)})
        Assert.Equal({255, 0, 0, 0, 0, 255}, {M.in5(1, 7), M.in5(1, 8), M.in5(1, 9), M.in5(2, 7), M.in5(2, 8), M.in5(2, 9)})
    End Sub
End Class
