Imports System.Reflection
Imports System.Windows.Forms
Imports M = StepViewer.Module1

''' <summary>
''' What the viewer's job tests share: the default forms, message boxes closed, file dialogs
''' answered, ribbon clicks, loading a file through the import form as the user does, a small
''' MUP model and the drawn buffers.
''' </summary>
Friend Module ViewerKit
    Private ReadOnly Viewer As Assembly = GetType(StepViewer.import).Assembly

    ' Two triangles on four nodes, group 1 yellow, group 2 (hidden) blue, and a $ZOOM_DX11 block.
    Friend Const Mup As String =
"$NGR
ANZAHL ELEMENTE: 2
ANZAHL ELEMENTGRUPPEN: 2
x
x
     1     6     3    1SHEL3        ISOTROP                    16776960
     2     6     3   -1SHEL3        ISOTROP                         255
$EKN
x
x
     1   1      1      2      3
     2   2      2      4      3
$COOR
ANZAHL GESAMTKNOTEN:  4
ANZAHL ECKKNOTEN:  4
ANZAHL CADKNOTEN:  4
x
               1 0.0000000E+00  0.0000000E+00  0.0000000E+00
               2 1.0000000E+01  0.0000000E+00  0.0000000E+00
               3 0.0000000E+00  2.0000000E+01  0.0000000E+00
               4 1.0000000E+01  2.0000000E+01 -5.0000000E+00
$ZOOM_DX11
0
0
0
0
0
0
1
1
1
0
0
0
-ENDE-
"

    ''' <summary>Form1 shown; a new temp folder as every file folder of the viewer; returns it.</summary>
    Friend Function Einrichten() As String
        Dim dir = NewTempDir()
        If Not F1.Visible Then MitMeldungen(Sub() F1.Show())
        M.netzwerk_path = Path.Combine(dir, "net3ds.ini")
        M.meansstruktur = dir & "\"
        M.meansstl = dir & "\"
        M.meansobj = dir & "\"
        M.meansdxf = dir & "\"
        M.xe_z = 0 : M.ye_z = 0 : M.ze_z = 0
        M.datei_hinzufügen = 0
        Return dir
    End Function

    ' The viewer's default form instance (My.Forms.name), the one its own code uses.
    Friend Function Std(name As String) As Object
        Dim forms = Viewer.GetType("StepViewer.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static).GetValue(Nothing)
        Return forms.GetType().GetProperty(name).GetValue(forms)
    End Function

    Friend ReadOnly Property F1 As StepViewer.Form1
        Get
            Return CType(Std("Form1"), StepViewer.Form1)
        End Get
    End Property

    ' Runs act, closing the message boxes it shows; for every other open window, antwort gets the
    ' dialog that the window shows (the owner of Mono's dialog form, else Nothing). Returns the
    ' messages' texts.
    Friend Function MitMeldungen(act As Action, Optional antwort As Action(Of Object) = Nothing) As List(Of String)
        Dim texte As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       texte.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                       f.Close()
                                   ElseIf antwort IsNot Nothing Then
                                       antwort(f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))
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
        Return texte
    End Function

    ' Runs act, answering its file dialogs with the given path (Mono's dialog form and its file
    ' name box) and closing its message boxes.
    Friend Function MitDatei(datei As String, act As Action) As List(Of String)
        Return MitMeldungen(act, Sub(dlg)
                                     If TypeOf dlg Is FileDialog Then
                                         Dim fd = GetType(FileDialog)
                                         CType(fd.GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), Control).Text = datei
                                         CType(fd.GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), Button).PerformClick()
                                     End If
                                 End Sub)
    End Function

    Friend Sub Klick(item As Object)
        item.GetType().GetMethod("Klick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, Nothing)
    End Sub

    ' The user opens File > Load, picks the format radio, selects the file and clicks Load File.
    Friend Function Laden(datei As String, Optional format As Func(Of StepViewer.import, RadioButton) = Nothing, Optional hinzu As Boolean = False) As List(Of String)
        Dim imp = CType(Std("import"), StepViewer.import)
        M.step2stl_umwandeln = 0
        Return MitMeldungen(Sub()
                                imp.Show()
                                If format IsNot Nothing Then format(imp).Checked = True
                                If hinzu Then imp.RadioButton10.PerformClick()
                                imp.txtDirectory.Text = Path.GetDirectoryName(datei) & "\"
                                Dim name = Path.GetFileName(datei)
                                Dim eintrag = imp.lstFiles.Items.Cast(Of Object).FirstOrDefault(Function(x) CStr(x).EndsWith(name))
                                If eintrag Is Nothing Then eintrag = name : imp.lstFiles.Items.Add(name)
                                imp.lstFiles.SelectedItem = eintrag
                                imp.Button1.PerformClick()
                                If Not imp.IsDisposed Then imp.Close()
                            End Sub)
    End Function

    ' The floats in an engine object's vertex buffer (the stand-in's Buffer keeps its bytes).
    Friend Function Puffer(obj As Object, Optional typ As Type = Nothing) As Single()
        Dim b = CType((If(typ, obj.GetType())).GetField("_VertexBuffer", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj), SlimDX.Direct3D11.Buffer)
        Dim f(b.Data.Length \ 4 - 1) As Single
        System.Buffer.BlockCopy(b.Data, 0, f, 0, b.Data.Length)
        Return f
    End Function

    ' Red, green, blue of the first vertex of Form1's drawn triangle t in GeometryData's buffer (PNC: 9 floats).
    Friend Function Farbe(t As Integer) As String
        Dim f = Puffer(GetType(StepViewer.Form1).GetField("_ModelGeometry", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F1))
        Return String.Join(",", {f((t - 1) * 27 + 6), f((t - 1) * 27 + 7), f((t - 1) * 27 + 8)}.Select(Function(x) x.ToString(Globalization.CultureInfo.InvariantCulture)))
    End Function

    ' Writes the MUP model as teil.mup in dir and loads it.
    Friend Function MupLaden(dir As String) As String
        Dim datei = Path.Combine(dir, "teil.mup")
        File.WriteAllText(datei, Mup)
        Laden(datei)
        Return datei
    End Function
End Module
