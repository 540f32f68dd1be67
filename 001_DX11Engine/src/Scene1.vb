' Owns the Direct3D 11 output chain for one window control and the fixed pipeline states a frame
' is drawn with, and passes mouse and preset camera input to a trackball camera. The constructor
' builds, in order, the swap chain, the render target with its viewport, the depth target, four
' constant buffers, the camera, the rasterizer and depth-stencil states and seven shader wrappers;
' it stops at the first failure and records it in LastError. A frame runs Clear and Begin3D, then
' SetMaterial, SetTransformation and SetShader for each object before its draw calls, and ends
' with Present. The _ObjToWorld flag links these steps: Begin3D clears it, SetTransformation sets
' it, and SetShader reads it when it applies a shader wrapper. Rasterizer modes pick the clockwise
' or counterclockwise front-face state from the camera's handedness.
Imports System.Drawing
Imports System.Windows.Forms

Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.Windows

''' <summary>
''' Disposal uses the inherited IsDisposable pattern: Dispose(Boolean) below releases everything New
''' built, and New also wires it to the shared device's Disposing event so the scene is released
''' together with its device.
''' </summary>
Public Class Scene1
    Inherits IsDisposable

#Region " Private Data * Fields * Properties * "

    ''' <summary>
    ''' The shared engine device; its Direct3D device and immediate context are cached in the next
    ''' two fields, and every state and target binding in this class goes through that immediate
    ''' context.
    ''' </summary>
    Private _DX11Device As DX11Device
    Private _D3D11Device As SlimDX.Direct3D11.Device
    Private _D3D11Context As DeviceContext

    ''' <summary>
    ''' Presentation chain for the control given to New; OnResize rebuilds Direct3DTarget from the
    ''' DXGI swap chain, while DepthTarget is resized in place.
    ''' </summary>
    Private _DeviceSwapChain As DeviceSwapChain
    Private _Direct3DTarget As Direct3DTarget
    Private _DepthTarget As DepthTarget

    ''' <summary>
    ''' Besides the camera data written in Begin3D, this buffer also holds the light color and
    ''' ambient intensity that the LightColor and AmbientIntensity properties read and write.
    ''' </summary>
    Private _PerFrame As PerFrameBuffer                 'd3d11 constant buffer for per frame data
    Private _PerObject As PerObjectBuffer               'd3d11 constant buffer for per object data
    Private _PerMaterial As PerMaterialBuffer           'd3d11 constant buffer for per material data
    Private _ViewportData As ViewportDataBuffer         'd3d11 constant buffer for current viewport data

    ''' <summary>
    ''' Source of View, Projection and picking rays; it is sized from the render target in New and
    ''' OnResize, with near and far planes at 0.2 and 200.
    ''' </summary>
    Private _Camera As TrackballCamera                  'trackball camera

    Private _ShaderManagement As ShaderManagement               'shader management
    Private _VertexLayout As VertexLayoutType.VertexLayout      'current layout

    Private _ObjToWorld As Boolean = False              ' is current object transformed, true/false
    ''' <summary>
    ''' One wrapper per shader preset, all built on the shared _ShaderManagement; SetShader picks
    ''' one and hands it the vertex layout and the current _ObjToWorld flag.
    ''' </summary>
    Private _PlainColorShader As PlainColorShaderWrapper
    Private _PlainVertexColorShader As PlainVertexColorShaderWrapper
    Private _DiffuseColorShader As DiffuseColorShaderWrapper
    Private _DiffuseVertexColorShader As DiffuseVertexColorShaderWrapper
    Private _DiffuseMaxVertexColorShader As DiffuseMaxVertexColorShaderWrapper
    Private _PlainColorLineShader As PlainColorLineShaderWrapper
    Private _PlainVertexColorLineShader As PlainVertexColorLineShaderWrapper

    ''' <summary>
    ''' Each pair differs only in IsFrontCounterclockwise. The Ccw member is bound when the camera
    ''' is right-handed and the Cw member otherwise; none of the states culls.
    ''' </summary>
    Private _RasterizerModeSolidCw As RasterizerState            'rasterizer state with triangles solid filled, cull none
    Private _RasterizerModeSolidCcw As RasterizerState            'rasterizer state with triangles solid filled, cull none
    Private _RasterizerModeWireframeCw As RasterizerState            'rasterizer state for triangles wireframed, cull none
    Private _RasterizerModeWireframeCcw As RasterizerState            'rasterizer state for triangles wireframed, cull none
    ''' <summary>
    ''' Only this pair carries a depth bias. UpdateBiasedRasterizerStates replaces both objects,
    ''' rather than editing them, whenever the bias changes.
    ''' </summary>
    Private _RasterizerModeBiasedWireframeCw As RasterizerState            'rasterizer state for lines wireframed, cull none
    Private _RasterizerModeBiasedWireframeCcw As RasterizerState            'rasterizer state for lines wireframed, cull none

    ''' <summary>
    ''' Created once in CreateDepthStencilStates; Begin3D and the ZTest methods only swap which one
    ''' is set on the immediate context.
    ''' </summary>
    Private _OutputMergerZTestEnabled As DepthStencilState       'known states
    Private _OutputMergerZTestDisabled As DepthStencilState
    Private _OutputMergerZTestOverlay As DepthStencilState

    ''' <summary>
    ''' Stored as Color4 because Direct3DTarget.Clear takes it. The getter rebuilds an opaque Color
    ''' from three channels, so alpha is not carried back; for example, Red 0.5 gives CInt(127.5) =
    ''' 128, because CInt rounds halves to even.
    ''' </summary>
    Private _ClearColor As Color4
    Public Property ClearColor As Color
        Get
            Return Color.FromArgb(CInt(_ClearColor.Red * 255), CInt(_ClearColor.Green * 255), CInt(_ClearColor.Blue * 255))
        End Get
        Set(value As Color)
            _ClearColor = CType(value, Color4)
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the light color inside the PerFrame buffer object, and the getter returns
    ''' it opaque, as ClearColor does. Setting it changes only the stored value; nothing is uploaded
    ''' here.
    ''' </summary>
    Public Property LightColor As Color
        Get
            Return Color.FromArgb(CInt(_PerFrame.LightColor.Red * 255), CInt(_PerFrame.LightColor.Green * 255), CInt(_PerFrame.LightColor.Blue * 255))
        End Get
        Set(value As Color)
            _PerFrame.LightColor = CType(value, Color4) 'scene lightcolor
        End Set
    End Property
    ''' <summary>
    ''' The range [0.0..1.0] is not enforced; any value is stored unchanged.
    ''' </summary>
    Public Property AmbientIntensity As Single
        Get
            Return _PerFrame.AmbientIntensity
        End Get
        Set(value As Single)
            _PerFrame.AmbientIntensity = value 'ambient intensity [0.0..1.0]
        End Set
    End Property
    ''' <summary>
    ''' Pass-through to the camera. RightHanded also decides which member of each Cw/Ccw rasterizer
    ''' pair Begin3D and the mode methods bind, and which Euler-angle table SetView uses, so set it
    ''' before calling those.
    ''' </summary>
    Public Property RightHanded As Boolean
        Get
            Return _Camera.RightHanded
        End Get
        Set(value As Boolean)
            _Camera.RightHanded = value
        End Set
    End Property
    Public Property Ortho As Boolean
        Get
            Return _Camera.Ortho
        End Get
        Set(value As Boolean)
            _Camera.Ortho = value
        End Set
    End Property
    Public Property Target As Vector3
        Get
            Return _Camera.Target
        End Get
        Set(value As Vector3)
            _Camera.Target = value
        End Set
    End Property
    Public Property Zoom As Single
        Get
            Return _Camera.ZoomValue
        End Get
        Set(value As Single)
            _Camera.ZoomValue = value
        End Set
    End Property

    ''' <summary>
    ''' This initial value is not sent anywhere during construction; only assigning DefaultLineWidth
    ''' or calling SetLineWidth writes a width into the viewport buffer.
    ''' </summary>
    Private _DefaultLineWidth As Integer = 4
    Public Property DefaultLineWidth As Integer
        Get
            Return _DefaultLineWidth
        End Get
        Set(value As Integer)                   'set width for "wireframe and edges"'rasterizer states
            ' SetLineWidth stores the width in the viewport constant buffer; no rasterizer state
            ' carries it.
            _DefaultLineWidth = value
            SetLineWidth(value)
        End Set
    End Property

    ''' <summary>
    ''' A negative bias lowers the depth written for biased-wireframe pixels, pulling edges toward
    ''' the camera so they pass the Less depth test over the solid faces they lie on.
    ''' _DefaultDepthBias feeds CreateRasterizerStates, and _DepthBias records the bias of the
    ''' biased states currently built.
    ''' </summary>
    Private _DefaultDepthBias As Integer = -3200
    Private _DepthBias As Integer = -3200
    Public Property DefaultDepthBias As Integer
        Get
            Return _DefaultDepthBias
        End Get
        Set(value As Integer)                    'set depthe bias for "wireframe and edges"'rasterizer states
            _DefaultDepthBias = value
            ' Rebuilds both biased states. The context keeps whatever state object was set
            ' earlier, so bind the new ones again with ModeBiasedWireframe.
            UpdateBiasedRasterizerStates(value)
        End Set
    End Property

    ''' <summary>
    ''' Read straight from the camera, so these reflect every pan, rotation, zoom or resize since
    ''' the last Begin3D, not only what the shaders received.
    ''' </summary>
    Public ReadOnly Property View As Matrix
        Get
            Return _Camera.View
        End Get
    End Property
    Public ReadOnly Property Projection As Matrix
        Get
            Return _Camera.Projection
        End Get
    End Property
    Public ReadOnly Property ViewProjection As Matrix
        Get
            Return _Camera.ViewProjection
        End Get
    End Property

    ''' <summary>
    ''' Set by the constructor at its first failing step and by the state-creation helpers. Nothing
    ''' resets it to OK, so a later success leaves an earlier error in place.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK
    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

    ''' <summary>
    ''' Snapshot taken by PanByMouseStart; each drag is measured against it rather than against the
    ''' previous drag position.
    ''' </summary>
    Private _PanStartPosition As Point
    Private _PanStartTarget As Vector3
    Private _PanStartProjection As Matrix

#End Region

#Region " Creation + Destruction functions "

    ''' <summary>
    ''' Each step checks the result of the one before and returns early on failure, leaving later
    ''' fields Nothing, so callers must check LastError before using the scene; Dispose tolerates a
    ''' partly built scene. The order is required: the depth target and viewport buffer are sized
    ''' from the render target, and the camera from its width and height. The last steps bind the
    ''' targets and viewport so drawing works without a first resize, and verbose reaches only
    ''' ShaderManagement.
    ''' </summary>
    Public Sub New(ByVal dX11Device As DX11Device, ByVal c As Control, Optional verbose As Boolean = False)
        MyBase.New()

        'check for valid device
        If dX11Device Is Nothing Then
            ' With no device nothing is created, and the Disposing handler is never attached.
            _LastError = EngineResultType.EngineResult.InvalidDevice 'invalid device
            Console.WriteLine("Scene.New: Invalid device.")
            Exit Sub
        End If
        _DX11Device = dX11Device
        _D3D11Device = dX11Device.D3D11Device
        _D3D11Context = dX11Device.D3D11Device.ImmediateContext

        'create the device and swapchain
        _DeviceSwapChain = New DeviceSwapChain(dX11Device, DeviceSwapChain.DefaultDescription(c))
        If _DeviceSwapChain.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _DeviceSwapChain.LastError
            Console.WriteLine("Scene.New: Failed to create the SwapChain.")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: SwapChain created.")

        'create the rendertarget and viewport
        _Direct3DTarget = New Direct3DTarget(dX11Device, _DeviceSwapChain.DXGISwapChain, c.ClientSize.Width, c.ClientSize.Height)
        If _Direct3DTarget.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _Direct3DTarget.LastError
            Console.WriteLine("Scene.New: Failed to create the RenderTarget.")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: RenderTargetView created.")
        Console.WriteLine("Scene.New: ViewPort created.")
        Console.WriteLine("Scene.New: TargetView:  w " & _Direct3DTarget.Width.ToString & " h " & _Direct3DTarget.Height.ToString)

        'create depthstencil buffer, target and view
        _DepthTarget = New DepthTarget(dX11Device, DepthTarget.DefaultDescription(_Direct3DTarget.D3D11ViewPort))
        If _DepthTarget.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _DepthTarget.LastError
            Console.WriteLine("Scene.New: Failed to create the DepthTarget.")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: DepthTarget created.")
        Console.WriteLine("Scene.New: DepthTarget: w " & _DepthTarget.Width.ToString & " h " & _DepthTarget.Height.ToString)

        'create the PerFrame buffer
        _PerFrame = New PerFrameBuffer(dX11Device)
        If _PerFrame.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerFrame.LastError
            Console.WriteLine("Scene.New: Failed to create the PerFrame buffer.")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: PerFrame buffer created.")
        ' Each buffer is applied right after creation, and its LastError is checked a second time
        ' because Apply can fail on its own.
        _PerFrame.Apply()
        If _PerFrame.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerFrame.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerFrame buffer.")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: PerFrame buffer applied.")

        'create the PerObject buffer
        _PerObject = New PerObjectBuffer(dX11Device)
        If _PerObject.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerObject.LastError
            Console.WriteLine("Scene.New: Failed to create the PerObject buffer.")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: PerObject buffer created.")
        _PerObject.Apply()
        If _PerObject.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerObject.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerObject buffer.")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: PerObject buffer applied.")

        'create the PerMaterial buffer
        _PerMaterial = New PerMaterialBuffer(dX11Device)
        If _PerMaterial.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerMaterial.LastError
            Console.WriteLine("Scene.New: Failed to create the PerMaterial buffer.")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: PerMaterial buffer created.")
        _PerMaterial.Apply()
        If _PerMaterial.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerMaterial.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerMaterial buffer.")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: PerMaterial buffer applied.")

        'create the ViewportData buffer
        _ViewportData = New ViewportDataBuffer(dX11Device, _Direct3DTarget.Width, _Direct3DTarget.Height)
        If _ViewportData.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _ViewportData.LastError
            Console.WriteLine("Scene.New: Failed to create the ViewportData buffer.")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: ViewportData buffer created.")
        _ViewportData.Apply()
        If _ViewportData.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _ViewportData.LastError
            Console.WriteLine("Scene.New: Failed to apply the ViewportData buffer.")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: ViewportData buffer applied.")

        ' Geometry closer than 0.2 or farther than 200 from the camera falls outside the
        ' projection's depth range.
        _Camera = New TrackballCamera(_Direct3DTarget.Width, _Direct3DTarget.Height, 0.2F, 200.0F)
        Console.WriteLine("Scene.New: Camera created.")

        'create the rasterizer states (solid, wireframe)
        If Not CreateRasterizerStates() Then
            ' CreateRasterizerStates has already stored RasterizerStateCreationFailed in
            ' LastError, so this path only logs and stops.
            Console.WriteLine("Scene.New: Failed to create RasterizerState(s).")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: RaterizerState(s) created.")

        'create the depthstencil states
        If Not CreateDepthStencilStates() Then
            Console.WriteLine("Scene.New: Failed to create DepthStencilState(s).")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: DepthStencilState(s) created.")

        'create the commong shaders
        _ShaderManagement = New ShaderManagement(dX11Device, SlimDX.D3DCompiler.ShaderFlags.None, ShaderManagement.ShaderModel.Model_5_0, verbose)
        ' All seven wrappers share one manager, created just above with no compile flags and
        ' shader model 5.0.
        _PlainColorShader = New PlainColorShaderWrapper(_ShaderManagement)
        _PlainVertexColorShader = New PlainVertexColorShaderWrapper(_ShaderManagement)
        _DiffuseColorShader = New DiffuseColorShaderWrapper(_ShaderManagement)
        _DiffuseVertexColorShader = New DiffuseVertexColorShaderWrapper(_ShaderManagement)
        _DiffuseMaxVertexColorShader = New DiffuseMaxVertexColorShaderWrapper(_ShaderManagement)
        _PlainColorLineShader = New PlainColorLineShaderWrapper(_ShaderManagement)
        _PlainVertexColorLineShader = New PlainVertexColorLineShaderWrapper(_ShaderManagement)


        'apply bindings/settings
        Me.ApplyRenderTargetAndViewPort()

        'attach shared device dispose
        AddHandler dX11Device.Disposing, AddressOf Dispose

    End Sub

    ''' <summary>
    ''' Must run whenever the control's client area changes. Sizes below 1 are clamped, because a
    ''' minimized window reports zero; for example, 0 x 600 becomes 1 x 600. Each later step is
    ''' built from the object before it.
    ''' </summary>
    Public Sub OnResize(ByVal clientWidth As Integer, ByVal clientHeight As Integer)

        'check for dimensions
        If clientWidth < 1 Then clientWidth = 1
        If clientHeight < 1 Then clientHeight = 1

        'update our own render target
        If _Direct3DTarget IsNot Nothing Then
            ' The render target is built on the swap chain's buffer, so it is released before the
            ' swap chain resizes; DXGI does not resize buffers that are still referenced.
            _Direct3DTarget.Dispose()
        End If
        _DeviceSwapChain.OnResize()
        _Direct3DTarget = New Direct3DTarget(_DX11Device, _DeviceSwapChain.DXGISwapChain, clientWidth, clientHeight)
        ' The depth target and camera take the new viewport, so their size and aspect follow the
        ' render target.
        _DepthTarget.OnResize(_Direct3DTarget.D3D11ViewPort)
        _Camera.OnResize(_Direct3DTarget.D3D11ViewPort)
        _ViewportData.Update(clientWidth, clientHeight)
        ' The previous render target view was disposed, so the targets and viewport must be bound
        ' again before the next draw.
        ApplyRenderTargetAndViewPort()

    End Sub

#End Region

#Region " Scene Management Functions "

    ''' <summary>
    ''' Fills the color target with ClearColor and resets the depth buffer; call this once per frame
    ''' before Begin3D.
    ''' </summary>
    Public Sub Clear()

        _Direct3DTarget.Clear(_ClearColor)
        _DepthTarget.Clear()

    End Sub

    ''' <summary>
    ''' Restores the default 3D state at the start of a frame: depth test on, and solid fill with
    ''' the front winding matching the camera's handedness. It then sends the current camera to the
    ''' per-frame buffer, with the camera direction negated, and clears the world-transform flag so
    ''' objects drawn before SetTransformation are marked untransformed.
    ''' </summary>
    Public Sub Begin3D()

        '3d pre-defined settings
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestEnabled    'output merger: z/stencil test enabled
        If _Camera.RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCcw     'rasterizer: triangles solid, cull none
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCw     'rasterizer: triangles solid, cull none
        End If


        'set PerFrame
        _PerFrame.Update(_Camera.ViewProjection, -_Camera.Direction, _Camera.Position)
        ' The per-object buffer also receives this frame's ViewProjection, so both buffers carry
        ' the same camera.
        _PerObject.ViewProjection = _Camera.ViewProjection

        _ObjToWorld = False

    End Sub

    ''' <summary>
    ''' No work is done here; calling it is optional.
    ''' </summary>
    Public Sub End3D()

    End Sub

    ''' <summary>
    ''' Shows the finished frame through the swap chain; the frame must be drawn between Clear and
    ''' this call.
    ''' </summary>
    Public Sub Present()

        _DeviceSwapChain.Present()

    End Sub

    ''' <summary>
    ''' Rebuilds only the biased wireframe states. Unlike the DefaultDepthBias setter, it leaves
    ''' _DefaultDepthBias unchanged.
    ''' </summary>
    Public Sub SetDepthBias(ByVal depthBias As Integer)

        'rasterizerstates
        UpdateBiasedRasterizerStates(depthBias)

    End Sub

    ''' <summary>
    ''' Writes the width into the viewport constant buffer object, then calls Update on it.
    ''' </summary>
    Public Sub SetLineWidth(ByVal lineWidth As Integer)

        _ViewportData.LineWidth = lineWidth
        _ViewportData.Update()

    End Sub


#End Region

#Region " Scene Effect Functions "

    ''' <summary>set active material and update perMaterial shader buffer</summary>
    Public Sub SetMaterial(ByVal material As Material9Type.Material9)

        ' The material values are written into the per-material buffer, where the next draw's
        ' shaders read them.
        _PerMaterial.Update(material)

    End Sub
    ''' <summary>
    ''' Overload for a single color in place of a full material; it writes into the same
    ''' per-material buffer.
    ''' </summary>
    Public Sub SetMaterial(ByVal matColor As Color)

        _PerMaterial.Update(matColor)

    End Sub

    ''' <summary>
    ''' Call this after SetTransformation or TransformationOff for the object, because the current
    ''' _ObjToWorld is handed to the wrapper at this moment; changing the flag later has no effect
    ''' on a shader already applied.
    ''' </summary>
    Public Sub SetShader(ByVal layout As VertexLayoutType.VertexLayout, ByVal preset As ShaderPresetType.ShaderPreset1)

        Select Case preset

            Case ShaderPresetType.ShaderPreset1.PlainColor
                _PlainColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPresetType.ShaderPreset1.PlainVertexColor
                _PlainVertexColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPresetType.ShaderPreset1.DiffuseColor
                _DiffuseColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPresetType.ShaderPreset1.DiffuseVertexColor
                _DiffuseVertexColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPresetType.ShaderPreset1.MaxVertexColor
                _DiffuseMaxVertexColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPresetType.ShaderPreset1.PlainColorLine
                _PlainColorLineShader.Apply(layout, _ObjToWorld)

            Case ShaderPresetType.ShaderPreset1.PlainVertexColorLine
                _PlainVertexColorLineShader.Apply(layout, _ObjToWorld)

            ' Any other preset falls back to the plain color shader with no pixel shader bound, so
            ' the draw writes depth but leaves the render target's color unchanged.
            Case Else
                _PlainColorShader.Apply(layout, _ObjToWorld)
                _D3D11Context.PixelShader.Set(Nothing) 'disable shader for wireframe rendering

        End Select

    End Sub

    ''' <summary>
    ''' Uploads the object's world matrix and marks the object as transformed; call it before
    ''' SetShader for that object.
    ''' </summary>
    Public Sub SetTransformation(ByVal toWorld As Matrix)

        _PerObject.Update(toWorld)
        _ObjToWorld = True

    End Sub
    ''' <summary>
    ''' These only toggle the flag. The matrix last sent by SetTransformation stays in the buffer,
    ''' so TransformationOn reuses it without sending it again.
    ''' </summary>
    Public Sub TransformationOff()

        _ObjToWorld = False

    End Sub
    Public Sub TransformationOn()

        _ObjToWorld = True

    End Sub

#End Region

#Region " Rasterizer Modes "

    ''' <summary>
    ''' The Ccw state is chosen for a right-handed camera and the Cw state otherwise, matching the
    ''' choice in Begin3D.
    ''' </summary>
    Public Sub ModeSolid()

        If _Camera.RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCcw    'rasterizer: triangles solid, cull none
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCw    'rasterizer: triangles solid, cull none
        End If

    End Sub
    Public Sub ModeWireframe()

        If _Camera.RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeWireframeCcw 'rasterizer: lines wireframe, cull none
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeWireframeCw 'rasterizer: lines wireframe, cull none
        End If

    End Sub
    ''' <summary>
    ''' For edges over solid faces, draw the solid pass first and then switch to this mode, so the
    ''' biased lines win the depth test against the faces beneath them.
    ''' </summary>
    Public Sub ModeBiasedWireframe()

        If _Camera.RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeBiasedWireframeCcw 'rasterizer: lines wireframe, cull none
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeBiasedWireframeCw 'rasterizer: lines wireframe, cull none
        End If

    End Sub

#End Region

#Region " Output Merger Stages "

    ''' <summary>
    ''' With the depth test disabled, Direct3D also skips depth writes, so the DepthWriteMask set
    ''' for this state has no effect.
    ''' </summary>
    Public Sub ZTestDisabled()

        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestDisabled

    End Sub
    Public Sub ZTestEnabled()

        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestEnabled

    End Sub
    ''' <summary>
    ''' LessEqual lets a second pass at exactly the stored depth succeed, so geometry redrawn on the
    ''' same surface appears on top; with Less it would fail.
    ''' </summary>
    Public Sub ZTestOverlay()

        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestOverlay

    End Sub

#End Region

#Region " Camera - Pan "

    ''' <summary>
    ''' Stores the start point, camera target and projection. It must come before PanByMouseDrag, or
    ''' drags use whatever snapshot is stored.
    ''' </summary>
    Public Sub PanByMouseStart(ByVal position As Point)

        _PanStartPosition = position
        _PanStartTarget = _Camera.Target
        _PanStartProjection = _Camera.Projection

    End Sub
    ''' <summary>
    ''' Passes the start snapshot every time, so the pan follows the total mouse travel since the
    ''' start, not the step since the last drag.
    ''' </summary>
    Public Sub PanByMouseDrag(ByVal position As Point)

        _Camera.PanByMouseMove(_PanStartPosition, position, _PanStartTarget, _PanStartProjection)

    End Sub
    ''' <summary>
    ''' Nothing needs releasing; the snapshot stays until the next start.
    ''' </summary>
    Public Sub PanByMouseEnd()


    End Sub

#End Region

#Region " Camera - Rotate "

    ''' <summary>
    ''' Rotation keeps its drag state inside the camera, whereas panning keeps its start snapshot in
    ''' this class.
    ''' </summary>
    Public Sub RotateByMouseStart(ByVal position As Point)

        _Camera.RotateByMouseStart(position)

    End Sub
    Public Sub RotateByMouseDrag(ByVal position As Point)

        _Camera.RotateByMouseDrag(position)


    End Sub
    Public Sub RotateByMouseEnd()

        _Camera.RotateByMouseEnd()

    End Sub

    ''' <summary>by mouse (normalized arcball)</summary>
    Public Sub ZoomByMouseWheel(ByVal wheelDelta As Single, ByVal speed As Single)

        ' Wheel delta and speed go to the camera unchanged; the camera applies the scaling.
        _Camera.ZoomByMouseWheel(wheelDelta, speed)


    End Sub

#End Region

#Region " Camera - Set View Preset "

    ''' <summary>setup for up = z, north = +y, else right handed</summary>
    Public Sub SetView(ByVal preset As ViewPresetType.ViewPreset)

        ' Two tables of Euler angles: one for a right-handed, z-up camera and one for the other
        ' handedness. A preset with no matching case leaves the camera unchanged.
        If _Camera.RightHanded Then
            Select Case preset
                Case ViewPresetType.ViewPreset.Top
                    _Camera.SetRotationByEulerAngles(0.0F, 0.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.Bottom
                    _Camera.SetRotationByEulerAngles(0.0F, 180.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.South
                    _Camera.SetRotationByEulerAngles(0.0F, 90.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.North
                    _Camera.SetRotationByEulerAngles(0.0F, -90.0F, 180.0F, True)

                Case ViewPresetType.ViewPreset.West
                    _Camera.SetRotationByEulerAngles(90.0F, 0.0F, 90.0F, True)

                Case ViewPresetType.ViewPreset.East
                    _Camera.SetRotationByEulerAngles(-90.0F, 0.0F, -90.0F, True)

                    'iso towards south-east
                Case ViewPresetType.ViewPreset.IsoTopSE
                    _Camera.SetRotationByEulerAngles(45.0F, 35.0F, 60.0F, True)

                Case ViewPresetType.ViewPreset.IsoTopSW
                    _Camera.SetRotationByEulerAngles(-45.0F, 35.0F, -60.0F, True)

                Case ViewPresetType.ViewPreset.IsoTopNW
                    _Camera.SetRotationByEulerAngles(-45.0F, -35.0F, -120.0F, True)

                Case ViewPresetType.ViewPreset.IsoTopNE
                    _Camera.SetRotationByEulerAngles(45.0F, -35.0F, 120.0F, True)

                ' Bottom iso views use 145, that is 180 - 35, as the second angle, mirroring the
                ' 35 used for the top iso views.
                Case ViewPresetType.ViewPreset.IsoBottomSE
                    _Camera.SetRotationByEulerAngles(-45.0F, 145.0F, 120.0F, True)

                Case ViewPresetType.ViewPreset.IsoBottomSW
                    _Camera.SetRotationByEulerAngles(45.0F, 145.0F, -120.0F, True)

                Case ViewPresetType.ViewPreset.IsoBottomNW
                    _Camera.SetRotationByEulerAngles(45.0F, -145.0F, -60.0F, True)

                Case ViewPresetType.ViewPreset.IsoBottomNE
                    _Camera.SetRotationByEulerAngles(-45.0F, -145.0F, 60.0F, True)

            End Select

        Else

            ' In this table only the first two angles vary; the third is always 0.
            Select Case preset


                Case ViewPresetType.ViewPreset.Top
                    _Camera.SetRotationByEulerAngles(180.0F, -90.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.Bottom
                    _Camera.SetRotationByEulerAngles(0.0F, 90.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.South
                    _Camera.SetRotationByEulerAngles(180.0F, 0.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.North
                    _Camera.SetRotationByEulerAngles(0.0F, 0.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.West
                    _Camera.SetRotationByEulerAngles(90.0F, 0.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.East
                    _Camera.SetRotationByEulerAngles(-90.0F, 0.0F, 0.0F, True)

                    'iso towards south-east
                Case ViewPresetType.ViewPreset.IsoTopSE
                    ' Iso views turn 135, -135, -45 or 45 in the first angle for SE, SW, NW and
                    ' NE, and use -35 for top or +35 for bottom in the second.
                    _Camera.SetRotationByEulerAngles(135, -35.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.IsoTopSW
                    _Camera.SetRotationByEulerAngles(-135, -35.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.IsoTopNW
                    _Camera.SetRotationByEulerAngles(-45, -35.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.IsoTopNE
                    _Camera.SetRotationByEulerAngles(45, -35.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.IsoBottomSE
                    _Camera.SetRotationByEulerAngles(135, 35.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.IsoBottomSW
                    _Camera.SetRotationByEulerAngles(-135, 35.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.IsoBottomNW
                    _Camera.SetRotationByEulerAngles(-45, 35.0F, 0.0F, True)

                Case ViewPresetType.ViewPreset.IsoBottomNE
                    _Camera.SetRotationByEulerAngles(45, 35.0F, 0.0F, True)

            End Select

        End If


    End Sub

    ''' <summary>
    ''' Left and down negate the value, so PanLeftRight and PanUpDown treat positive values as right
    ''' and up.
    ''' </summary>
    Public Sub PanLeft(ByVal value As Single)

        _Camera.PanLeftRight(-value)

    End Sub
    Public Sub PanRight(ByVal value As Single)

        _Camera.PanLeftRight(value)

    End Sub
    Public Sub PanUp(ByVal value As Single)

        _Camera.PanUpDown(value)

    End Sub
    Public Sub PanDown(ByVal value As Single)

        _Camera.PanUpDown(-value)

    End Sub

    ''' <summary>
    ''' Zoom in passes a negative value to ZoomInOut, and zoom out a positive one.
    ''' </summary>
    Public Sub ZoomIn(ByVal value As Single)

        _Camera.ZoomInOut(-value)

    End Sub
    Public Sub ZoomOut(ByVal value As Single)

        _Camera.ZoomInOut(value)

    End Sub

#End Region

#Region " Rays and Tests "
    ''' <summary>
    ''' gets the camera ray by given window position
    ''' </summary>
    ''' <param name="posX">window x position</param>
    ''' <param name="posY">window y position</param>
    Public Function GetCameraRay(ByVal posX As Integer, ByVal posY As Integer) As Ray

        ' The ray comes from the camera's current state, including the size set by the last
        ' OnResize.
        Return _Camera.GetRay(posX, posY)

    End Function
#End Region

#Region " Private Helper Functions "

    ''' <summary>
    ''' The depth view goes first and the render target second, in the order OutputMerger.SetTargets
    ''' takes them. The viewport is the render target's own, so rasterized pixels cover it exactly.
    ''' </summary>
    Private Sub ApplyRenderTargetAndViewPort()

        'set as output targets for the outputmerger
        _D3D11Context.OutputMerger.SetTargets(_DepthTarget.BufferDSV, _Direct3DTarget.D3D11RenderTarget)

        'set as viewports for rasterizer
        _D3D11Context.Rasterizer.SetViewports(_Direct3DTarget.D3D11ViewPort)

    End Sub

    ''' <summary>
    ''' One description is reused for all six states; each block sets all four fields it uses, so no
    ''' setting carries over from the block before. Only the last two get a bias, taken from
    ''' _DefaultDepthBias at the moment of creation.
    ''' </summary>
    Private Function CreateRasterizerStates() As Boolean

        Dim rsd As New RasterizerStateDescription

        Try

            rsd.DepthBias = 0
            rsd.CullMode = SlimDX.Direct3D11.CullMode.None
            rsd.FillMode = SlimDX.Direct3D11.FillMode.Solid
            rsd.IsFrontCounterclockwise = False
            _RasterizerModeSolidCw = RasterizerState.FromDescription(_D3D11Device, rsd)     'rasterizer: triangles solid, cull none

            rsd.DepthBias = 0
            rsd.CullMode = SlimDX.Direct3D11.CullMode.None
            rsd.FillMode = SlimDX.Direct3D11.FillMode.Solid
            rsd.IsFrontCounterclockwise = True
            _RasterizerModeSolidCcw = RasterizerState.FromDescription(_D3D11Device, rsd)     'rasterizer: triangles solid, cull none


            rsd.DepthBias = 0
            rsd.CullMode = SlimDX.Direct3D11.CullMode.None
            rsd.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            rsd.IsFrontCounterclockwise = False
            _RasterizerModeWireframeCw = RasterizerState.FromDescription(_D3D11Device, rsd)      'rasterizer: lines wireframe, cull none

            rsd.DepthBias = 0
            rsd.CullMode = SlimDX.Direct3D11.CullMode.None
            rsd.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            rsd.IsFrontCounterclockwise = True
            _RasterizerModeWireframeCcw = RasterizerState.FromDescription(_D3D11Device, rsd)      'rasterizer: lines wireframe, cull none

            rsd.DepthBias = _DefaultDepthBias
            rsd.CullMode = SlimDX.Direct3D11.CullMode.None
            rsd.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            rsd.IsFrontCounterclockwise = False
            _RasterizerModeBiasedWireframeCw = RasterizerState.FromDescription(_D3D11Device, rsd) 'rasterizer: lines wireframe, cull none

            rsd.DepthBias = _DefaultDepthBias
            rsd.CullMode = SlimDX.Direct3D11.CullMode.None
            rsd.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            rsd.IsFrontCounterclockwise = True
            _RasterizerModeBiasedWireframeCcw = RasterizerState.FromDescription(_D3D11Device, rsd) 'rasterizer: lines wireframe, cull none

            Return True

        Catch e As Exception
            ' Any failure records RasterizerStateCreationFailed and returns False. States created
            ' before the failing one stay assigned, and Dispose releases them.
            _LastError = EngineResultType.EngineResult.RasterizerStateCreationFailed
            Console.WriteLine("Scene.CreateRasterizerStates: Error: " & e.ToString)
            Return False
        End Try

    End Function
    ''' <summary>call for biased rasterizer state after change</summary>
    Private Function UpdateBiasedRasterizerStates(ByVal depthBias As Integer) As Boolean

        ' The old objects are released before new ones are built, because state objects are
        ' replaced rather than edited. _DepthBias is stored only after both new states exist.
        If _RasterizerModeBiasedWireframeCw IsNot Nothing Then CType(_RasterizerModeBiasedWireframeCw, IDisposable).Dispose()
        If _RasterizerModeBiasedWireframeCcw IsNot Nothing Then CType(_RasterizerModeBiasedWireframeCcw, IDisposable).Dispose()

        Dim rsd As New RasterizerStateDescription

        Try

            rsd.DepthBias = depthBias
            rsd.CullMode = SlimDX.Direct3D11.CullMode.None
            rsd.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            rsd.IsFrontCounterclockwise = False
            _RasterizerModeBiasedWireframeCw = RasterizerState.FromDescription(_D3D11Device, rsd) 'rasterizer: lines wireframe, cull none

            rsd.DepthBias = depthBias
            rsd.CullMode = SlimDX.Direct3D11.CullMode.None
            rsd.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            rsd.IsFrontCounterclockwise = True
            _RasterizerModeBiasedWireframeCcw = RasterizerState.FromDescription(_D3D11Device, rsd) 'rasterizer: lines wireframe, cull none

            _DepthBias = depthBias

            Return True

        Catch e As Exception
            _LastError = EngineResultType.EngineResult.RasterizerStateCreationFailed
            Console.WriteLine("Scene.UpdateBiasedRasterizerStates: Error: " & e.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The three states differ only in depth enable and comparison: Enabled uses Less with full
    ''' depth writes, Disabled turns the test off, and Overlay uses LessEqual.
    ''' </summary>
    Private Function CreateDepthStencilStates() As Boolean

        Dim dsd As New DepthStencilStateDescription

        Try
            dsd.IsDepthEnabled = True
            dsd.IsStencilEnabled = False
            dsd.DepthWriteMask = DepthWriteMask.All
            dsd.DepthComparison = Comparison.Less
            _OutputMergerZTestEnabled = DepthStencilState.FromDescription(_D3D11Device, dsd)

            dsd.IsDepthEnabled = False
            dsd.IsStencilEnabled = False
            dsd.DepthWriteMask = DepthWriteMask.All
            dsd.DepthComparison = Comparison.Less
            _OutputMergerZTestDisabled = DepthStencilState.FromDescription(_D3D11Device, dsd)  'output merger: z/stencil test disabled

            dsd.IsDepthEnabled = True
            dsd.IsStencilEnabled = False
            dsd.DepthWriteMask = DepthWriteMask.All
            dsd.DepthComparison = Comparison.LessEqual
            _OutputMergerZTestOverlay = DepthStencilState.FromDescription(_D3D11Device, dsd)  'output merger: z/stencil test for overlay

            Return True
        Catch e As Exception
            _LastError = EngineResultType.EngineResult.DepthStateCreationFailed
            Console.WriteLine("Scene.CreateDepthStencilStates: Error: " & e.ToString)
            Return False
        End Try

    End Function

#End Region

#Region " IDisposable "

    ''' <summary>
    ''' The base class's disposed flag limits the release work to one pass. Every field is checked
    ''' for Nothing because construction may have stopped early. Pipeline states go first, then the
    ''' device handler, the shader manager and the constant buffers, and last the depth target,
    ''' render target and swap chain, in reverse of their creation.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If Not MyBase.disposed Then
            If disposing Then
                'unmanaged
                If _OutputMergerZTestOverlay IsNot Nothing Then CType(_OutputMergerZTestOverlay, IDisposable).Dispose()
                If _OutputMergerZTestDisabled IsNot Nothing Then CType(_OutputMergerZTestDisabled, IDisposable).Dispose()
                If _OutputMergerZTestEnabled IsNot Nothing Then CType(_OutputMergerZTestEnabled, IDisposable).Dispose()

                If _RasterizerModeBiasedWireframeCw IsNot Nothing Then CType(_RasterizerModeBiasedWireframeCw, IDisposable).Dispose()
                If _RasterizerModeBiasedWireframeCcw IsNot Nothing Then CType(_RasterizerModeBiasedWireframeCcw, IDisposable).Dispose()
                If _RasterizerModeWireframeCw IsNot Nothing Then CType(_RasterizerModeWireframeCw, IDisposable).Dispose()
                If _RasterizerModeWireframeCcw IsNot Nothing Then CType(_RasterizerModeWireframeCcw, IDisposable).Dispose()
                If _RasterizerModeSolidCw IsNot Nothing Then CType(_RasterizerModeSolidCw, IDisposable).Dispose()
                If _RasterizerModeSolidCcw IsNot Nothing Then CType(_RasterizerModeSolidCcw, IDisposable).Dispose()

                'detach shared device dispose
                If _DX11Device IsNot Nothing Then RemoveHandler _DX11Device.Disposing, AddressOf Dispose

                'managed
                If _ShaderManagement IsNot Nothing Then _ShaderManagement.Dispose()

                If _ViewportData IsNot Nothing Then _ViewportData.Dispose()
                If _PerMaterial IsNot Nothing Then _PerMaterial.Dispose()
                If _PerObject IsNot Nothing Then _PerObject.Dispose()
                If _PerFrame IsNot Nothing Then _PerFrame.Dispose()

                If _DepthTarget IsNot Nothing Then _DepthTarget.Dispose()
                If _Direct3DTarget IsNot Nothing Then _Direct3DTarget.Dispose()
                If _DeviceSwapChain IsNot Nothing Then _DeviceSwapChain.Dispose()

            End If
        End If
        ' The base call runs whether or not this instance was already disposed.
        MyBase.Dispose(disposing)

    End Sub

#End Region

End Class
