Imports DX11Engine
Imports DX11Engine.VertexLayoutType
Imports DX11Engine.ShaderPresetType
Imports SlimDX

''' <summary>
''' The start of the main window (engine objects, colours, folders, main view), the drawing of a
''' frame (Render) and of a changed model (Render2), and the picking of nodes and triangles.
''' </summary>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes the engine objects on RenderPanel, reads the colours and the folders with the recent
    ''' files, and saves the first view as the main view.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The view slots, the preset code, the measuring points, the five recent files, the fields
        ' of 20 animations (Animation > Load reads into them), and the edge lines and marked edges
        ' up to the model limits.
        ReDim animations_felder(15, 20)
        ReDim gedrehte_ansicht(28)
        ReDim data1(1, 1)
        ReDim messpunkte(2)
        ReDim meineintrag(5)
        ReDim in7ka(in7ka_zulaessig, 3)
        ReDim le_ngr(in7zulaessig)
        knoten_skalierung = 1
        ' Without a colour file the background is the scene's first gradient (blue to white).
        i1_hintergrund = -1
        i2_hintergrund = -1
        i3_hintergrund = -1

        ' Scene5 draws its Direct2D overlay through a shared Direct3D 10.1 device.
        _DX11Device = New DX11Device({Direct3D11.FeatureLevel.Level_11_0, Direct3D11.FeatureLevel.Level_10_1}, Direct3D11.DeviceCreationFlags.None, True)
        _Scene = New Scene5(_DX11Device, RenderPanel)
        _MouseProvider = New MouseProvider(RenderPanel)
        AddHandler _MouseProvider.OnControlMouseChanges, AddressOf MouseInput

        ' The inset (200 x 200 pixels, orthographic, 5 units high) shows the axes and a sphere of
        ' circles; the arrow tips are at 25 * 0.07 = 1.75 units.
        _UcsIconColorX = Color.Red
        _UcsIconColorY = Color.Green
        _UcsIconColorZ = Color.Blue
        _UcsIcon = New UcsIcon(_DX11Device, 0.07F, _UcsIconColorX, _UcsIconColorY, _UcsIconColorZ)
        _AxisSphere = New AxisSphere(_DX11Device, 1.9F, 48, _UcsIconColorX, _UcsIconColorY, _UcsIconColorZ)
        _UcsIconX = _UcsIcon.ArrowX
        _UcsIconY = _UcsIcon.ArrowY
        _UcsIconZ = _UcsIcon.ArrowZ
        _DWFont1 = New DirectWrite.TextFormat(_Scene.DirectWriteFactory, "Arial", DirectWrite.FontWeight.Bold, DirectWrite.FontStyle.Normal, DirectWrite.FontStretch.Normal, 14.0F, "en-us")
        _DWLabelX = New DirectWrite.TextLayout(_Scene.DirectWriteFactory, "X", _DWFont1, 20.0F, 20.0F)
        _DWLabelY = New DirectWrite.TextLayout(_Scene.DirectWriteFactory, "Y", _DWFont1, 20.0F, 20.0F)
        _DWLabelZ = New DirectWrite.TextLayout(_Scene.DirectWriteFactory, "Z", _DWFont1, 20.0F, 20.0F)

        color_einlesen()
        netzwerk_einladen()
        Form1_Resize(Me, EventArgs.Empty)
        hauptansicht_sichern()
    End Sub

    ''' <summary>
    ''' RenderPanel fills the window below the ribbon, and the scene takes the panel's size.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If RenderPanel Is Nothing Then Exit Sub
        If Me.ClientSize.Width - 2 * RenderPanel.Left < 1 Or Me.ClientSize.Height - RenderPanel.Top < 1 Then Exit Sub
        RenderPanel.Size = New Size(Me.ClientSize.Width - 2 * RenderPanel.Left, Me.ClientSize.Height - RenderPanel.Top)
        If _Scene Is Nothing Then Exit Sub
        _Scene.OnResize(RenderPanel.ClientSize.Width, RenderPanel.ClientSize.Height)
        Render()
    End Sub

    ''' <summary>
    ''' Builds the model's geometry, its edge lines and node markers anew from the arrays, then
    ''' draws. Called after every change of the model, its colours, the view scale or a mode.
    ''' </summary>
    Public Sub Render2()
        If _Scene Is Nothing Then Exit Sub
        freigeben(_ModelGeometry)
        freigeben(_ModelKanten1)
        freigeben(_ModelKanten1b)
        freigeben(_NodeMarker)
        _ModelGeometry = Nothing
        _ModelKanten1 = Nothing
        _ModelKanten1b = Nothing
        _NodeMarker = Nothing

        If nfla > 0 And xmaxver <> 0 Then
            _ModelGeometry = New GeometryData(_DX11Device, VertexLayout.PositionNormalColored)

            ' The outside edges of node mode, or else the model's edges with "with Edges". An
            ' object with nothing to draw (no line or node shown) is dropped.
            If outside_modus = 1 And nelka > 0 Then
                _ModelKanten1b = New Kanten1bData(_DX11Device)
                If _ModelKanten1b.LastError <> EngineResultType.EngineResult.OK Then _ModelKanten1b = Nothing
            ElseIf RibbonCheckBox6.Checked Then
                hidden_line.kanten_bestimmen()
                _ModelKanten1 = New Kanten1Data(_DX11Device)
                If _ModelKanten1.LastError <> EngineResultType.EngineResult.OK Then _ModelKanten1 = Nothing
            End If

            If knoten_modus = 1 Then
                _NodeMarker = New NodeMarker(_DX11Device, _SelectedVertex)
                If _NodeMarker.LastError <> EngineResultType.EngineResult.OK Then _NodeMarker = Nothing
            End If
        End If
        Render()
    End Sub

    ''' <summary>
    ''' Releases an engine object that is replaced, and its hook on the device.
    ''' </summary>
    Private Sub freigeben(ByVal objekt As DX11Engine.IsDisposable)
        If objekt Is Nothing Then Exit Sub
        RemoveHandler _DX11Device.Disposing, AddressOf objekt.Dispose
        objekt.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one frame: background, the model in its display style ("Rendering", "with Mesh",
    ''' "Wire Mesh"), the picked triangle, edge lines and node markers; the axes in the inset;
    ''' then the axis labels, node numbers and text markups over it.
    ''' </summary>
    Public Sub Render()
        Dim i As Integer
        Dim p As Point
        If _DisableRenderMethod Then Exit Sub
        If _Scene Is Nothing Then Exit Sub

        ' Background: the codes -1, -2, -3 (Farben) pick the scene's gradients 0, 1, 2.
        If i1_hintergrund < 0 Then
            _Scene.EnableBackground = True
            _Scene.SelectedBackground = -i1_hintergrund - 1
        Else
            _Scene.EnableBackground = False
            _Scene.ClearColor = Color.FromArgb(i1_hintergrund, i2_hintergrund, i3_hintergrund)
        End If

        _Scene.Clear()
        _Scene.Begin3D()

        If _ModelGeometry IsNot Nothing Then
            _Scene.SetShader(VertexLayout.PositionNormalColored, ShaderPreset.DiffuseVertexColor)
            If RibbonCheckBox5.Checked Then
                _Scene.ModeWireframe()
            Else
                _Scene.ModeSolid()
            End If
            _ModelGeometry.Apply()
            _ModelGeometry.Draw()
            ' "with Mesh": the triangle edges in black over the shaded faces.
            If RibbonCheckBox4.Checked Then
                _Scene.ModeBiasedWireframe()
                _Scene.SetMaterial(Color.Black)
                _Scene.SetShader(VertexLayout.PositionNormalColored, ShaderPreset.PlainColor)
                _ModelGeometry.Draw()
            End If
            _Scene.ModeSolid()
            ' The triangle picked in Triangle mode, red over its face. DrawFacet counts only the
            ' drawn triangles (hidden parts skipped): it takes the picked row's place among them.
            If flaechen_modus = 1 And _SelectedFacet > 0 Then
                _Scene.ZTestOverlay()
                _Scene.SetMaterial(Color.Red)
                _Scene.SetShader(VertexLayout.PositionNormalColored, ShaderPreset.PlainColor)
                Dim stelle As Integer = 0
                For i = 1 To _SelectedFacet
                    If le(i) = 0 Then Continue For
                    If in5(le(i), 4) <> -1 Then stelle = stelle + 1
                Next
                _ModelGeometry.DrawFacet(stelle)
                _Scene.ZTestEnabled()
            End If
        End If
        If _ModelKanten1 IsNot Nothing Then
            _Scene.SetShader(_ModelKanten1.Layout, ShaderPreset.PlainVertexColor)
            _ModelKanten1.Apply()
            _ModelKanten1.Draw()
        End If
        If _ModelKanten1b IsNot Nothing Then
            _Scene.SetShader(_ModelKanten1b.Layout, ShaderPreset.PlainVertexColor)
            _ModelKanten1b.Apply()
            _ModelKanten1b.Draw()
        End If
        If _NodeMarker IsNot Nothing Then
            _Scene.SetShader(_NodeMarker.Layout, ShaderPreset.PlainVertexColor)
            _NodeMarker.Apply()
            _NodeMarker.Draw()
        End If

        ' The inset turns with the model.
        _Scene.SetRenderTarget(1)
        _Scene.SetShader(_UcsIcon.Layout, ShaderPreset.DiffuseVertexColor)
        _UcsIcon.Apply()
        _UcsIcon.Draw()
        _Scene.SetShader(_AxisSphere.Layout, ShaderPreset.PlainVertexColor)
        _AxisSphere.Apply()
        _AxisSphere.Draw()
        _Scene.End3D()

        _Scene.Begin2D()
        ' The Direct2D target and brush are made anew when the scene is resized.
        _D2DTarget = _Scene.Direct2DRenderTarget
        _D2DBrush = _Scene.Direct2DBrush
        _D2DTarget.BeginDraw()
        _D2DTarget.Clear(New Color4(0, 0, 0, 0))
        p = _Scene.ChildViewProject(_UcsIconX)
        _D2DBrush.Color = New Color4(_UcsIconColorX)
        _D2DTarget.DrawTextLayout(New PointF(p.X, p.Y), _DWLabelX, _D2DBrush)
        p = _Scene.ChildViewProject(_UcsIconY)
        _D2DBrush.Color = New Color4(_UcsIconColorY)
        _D2DTarget.DrawTextLayout(New PointF(p.X, p.Y), _DWLabelY, _D2DBrush)
        p = _Scene.ChildViewProject(_UcsIconZ)
        _D2DBrush.Color = New Color4(_UcsIconColorZ)
        _D2DTarget.DrawTextLayout(New PointF(p.X, p.Y), _DWLabelZ, _D2DBrush)

        ' Node numbers beside the shown nodes.
        If knoten_numerierung_einschalten = 1 And knoten_modus = 1 And neck > 0 And xmaxver <> 0 Then
            Dim zeigen() As Boolean = NodeMarker.KnotenAnzeigen()
            _D2DBrush.Color = New Color4(Color.Black)
            For i = 1 To neck
                If Not zeigen(i) Then Continue For
                p = _Scene.MainViewProject(sichtkoordinaten(i))
                _D2DTarget.DrawText(Trim(Str(i)), _DWFont1, New RectangleF(p.X + 4, p.Y - 16, 80, 16), _D2DBrush)
            Next
        End If

        ' Text markups (texteingabe): text, x, y in panel pixels, colour name.
        If markup_erstellen = 1 Then
            For i = 1 To markup_anzahl
                _D2DBrush.Color = New Color4(Color.FromName(markup_felder(4, i)))
                _D2DTarget.DrawText(markup_felder(1, i), _DWFont1, New RectangleF(Val(markup_felder(2, i)), Val(markup_felder(3, i)), 400, 20), _D2DBrush)
            Next
        End If
        _D2DTarget.EndDraw()
        _Scene.End2D()

        _Scene.Present()
    End Sub

    ''' <summary>
    ''' The shown node nearest to panel pixel (x, y), within 10 pixels; 0 for none.
    ''' </summary>
    Public Function FindVertex(ByVal x As Integer, ByVal y As Integer) As Integer
        Dim g1c As SlimDX.Matrix = _Scene.ViewProjection
        Dim zeigen() As Boolean = NodeMarker.KnotenAnzeigen()
        Dim ssp As Vector3
        Dim i, abstand, kleinster As Integer
        FindVertex = 0
        kleinster = 10
        For i = 1 To neck
            If Not zeigen(i) Then Continue For
            ssp = Vector3.Project(sichtkoordinaten(i), 0, 0, RenderPanel.Width, RenderPanel.Height, 0, 1, g1c)
            abstand = ScreenDistance(ssp.X, ssp.Y, x, y)
            If abstand <= kleinster Then
                kleinster = abstand
                FindVertex = i
            End If
        Next
    End Function

    ''' <summary>
    ''' The drawn triangle (kfl row) that the camera ray through panel pixel (x, y) hits first;
    ''' 0 for none.
    ''' </summary>
    Public Function FindFacet(ByVal x As Integer, ByVal y As Integer) As Integer
        Dim strahl As Ray = _Scene.GetCameraRay(x, y)
        Dim p0, kante1, kante2, h, s, q As Vector3
        Dim a, u, v, t, abstand, kleinster As Single
        Dim i As Integer
        FindFacet = 0
        kleinster = Single.MaxValue
        For i = 1 To nfla
            If le(i) = 0 Then Continue For
            If in5(le(i), 4) = -1 Then Continue For
            ' Ray and triangle: the hit is p0 + u * kante1 + v * kante2 with u, v >= 0 and
            ' u + v <= 1, at distance t > 0 along the ray.
            p0 = sichtkoordinaten(kfl(i, 1))
            kante1 = Vector3.Subtract(sichtkoordinaten(kfl(i, 2)), p0)
            kante2 = Vector3.Subtract(sichtkoordinaten(kfl(i, 3)), p0)
            h = Vector3.Cross(strahl.Direction, kante2)
            a = Vector3.Dot(kante1, h)
            If a = 0 Then Continue For
            s = Vector3.Subtract(strahl.Position, p0)
            u = Vector3.Dot(s, h) / a
            If u < 0 Or u > 1 Then Continue For
            q = Vector3.Cross(s, kante1)
            v = Vector3.Dot(strahl.Direction, q) / a
            If v < 0 Or u + v > 1 Then Continue For
            t = Vector3.Dot(kante2, q) / a
            If t <= 0 Then Continue For
            abstand = WorldDistance(strahl.Position, strahl.Position + strahl.Direction * t)
            If abstand < kleinster Then
                kleinster = abstand
                FindFacet = i
            End If
        Next
    End Function

    ''' <summary>
    ''' Shows the picked node (_SelectedVertex) with its coordinates and marks it red; iface2 takes
    ''' it for the measuring points.
    ''' </summary>
    Public Sub knoten_modus_ausgabe()
        Dim n As Integer = _SelectedVertex
        iface2 = n
        ToolStripStatusLabel1.Text = "Node " & Str(n) & ":  X=" & Str(din8(n, 1) + xe_z) & "  Y=" & Str(din8(n, 2) + ye_z) & "  Z=" & Str(din8(n, 3) + ze_z)
        RibbonPanel4.Text = ToolStripStatusLabel1.Text
        Render2()
    End Sub

    ''' <summary>
    ''' After each mouse release: the measuring arrow once both measuring points are picked
    ''' (messen.bemassungspfeil_erzeugen builds it only when the active point has changed), and the
    ''' text markups drawn again over the view.
    ''' </summary>
    Public Sub text_und_masspfeil_anzeigen()
        If messpunkte_erstellen = 1 And messpunkte(1) > 0 And messpunkte(2) > 0 Then
            messen.bemassungspfeil_erzeugen()
        End If
        If markup_erstellen = 1 And markup_anzahl > 0 Then Render()
    End Sub

End Class
