' Owns the Direct3D 11 drawing for one window control: swap chain, a main render target with
' depth, a 200 by 200 inset target with its own depth, the shared constant buffers, two trackball
' cameras, three gradient backgrounds, a Direct2D overlay and the fixed pipeline state objects.
' The constructor builds these in dependency order and stops at the first failure, leaving the
' cause in LastError. A frame is expected to run Clear, Begin3D, draw calls, End3D, Begin2D,
' overlay drawing, End2D, then Present, because each call sets up the context state the next one
' relies on. Camera navigation goes to the main camera and records a 16-slot ring of previous
' views that PreviousView walks backwards.
Imports SlimDX
Imports SlimDX.Windows
Imports SlimDX.DXGI
Imports SlimDX.D3DCompiler
Imports SlimDX.Direct3D11
Imports SlimDX.Direct2D
Imports DX11Engine.EngineResultType
Imports DX11Engine.VertexLayoutType
Imports DX11Engine.ShaderPresetType
Imports DX11Engine.ViewPresetType
Imports DX11Engine.Material9Type

''' <summary>
''' Disposal is driven both by callers and by the device's Disposing event, which the constructor
''' subscribes Dispose to; the inherited disposed flag keeps a second call from releasing anything
''' twice.
''' </summary>
Public Class Scene5
    Inherits IsDisposable

    'Background color management
    Private BG0_TOP As Drawing.Color = Drawing.Color.LightSkyBlue
    ''' <summary>
    ''' Top and bottom colors of the three backgrounds, passed in pairs to _Background(0), (1) and
    ''' (2); pair 0 is the one selected after construction.
    ''' </summary>
    Private BG0_BOT As Drawing.Color = Drawing.Color.White
    Private BG1_TOP As Drawing.Color = Drawing.Color.Gray
    Private BG1_BOT As Drawing.Color = Drawing.Color.White
    Private BG2_TOP As Drawing.Color = Drawing.Color.Olive
    Private BG2_BOT As Drawing.Color = Drawing.Color.White

    'Device
    Private _DX11Device As DX11Device
    ''' <summary>
    ''' Cached from the DX11Device so every state change and target binding in this class goes
    ''' through the same immediate context.
    ''' </summary>
    Private _D3D11Device As SlimDX.Direct3D11.Device
    Private _D3D11Context As DeviceContext

    'SwapChain
    Private _DeviceSwapChain As DeviceSwapChain

    'RenderTargets
    Private _MainView As Direct3DTarget
    ''' <summary>
    ''' Each depth target is sized from the viewport of the color target it pairs with, so main and
    ''' inset depth always match their color buffers.
    ''' </summary>
    Private _MainDepth As DepthTarget
    Private _ChildView As ChildViewTarget
    Private _ChildDepth As DepthTarget
    ''' <summary>
    ''' Top-left corner of the inset in main-view pixels; it places the inset at the bottom-left and
    ''' shifts ChildViewProject results into window coordinates.
    ''' </summary>
    Private _ChildViewOffset As Drawing.Point

    'Constant Buffers to Shader
    Private _PerFrame As PerFrameBuffer
    ''' <summary>
    ''' These buffers are created and applied once in the constructor; afterwards the class only
    ''' updates their contents.
    ''' </summary>
    Private _PerObject As PerObjectBuffer
    Private _PerMaterial As PerMaterialBuffer
    Private _ViewportData As ViewportDataBuffer

    'Cameras
    Private _Camera As TrackballCamera
    ''' <summary>
    ''' Gets its rotation copied from the main camera in SetRenderTarget(1) and is forced
    ''' orthographic in the constructor.
    ''' </summary>
    Private _CameraChild As TrackballCameraChild

    'Background color
    Private _Background(2) As Background
    ''' <summary>
    ''' _SelectedBackground indexes _Background, whose valid indices are 0 to 2; the
    ''' SelectedBackground setter keeps it inside that range.
    ''' </summary>
    Private _BackgroundEnabled As Boolean
    Private _SelectedBackground As Integer

    'Direct2D
    Private _2DOverlay As Direct2DTarget

    'ShaderManagement
    Private _ShaderManagement As ShaderManagement

    'ShaderWrappers
    Private _VertexLayout As VertexLayoutType.VertexLayout
    ''' <summary>
    ''' Passed to every shader wrapper in SetShader to choose whether the per-object world matrix is
    ''' used; Begin3D and SetRenderTarget reset it to False, SetTransformation and TransformationOn
    ''' set it.
    ''' </summary>
    Private _ObjToWorld As Boolean = False
    Private _PlainColorShader As PlainColorShaderWrapper
    Private _PlainVertexColorShader As PlainVertexColorShaderWrapper
    Private _DiffuseColorShader As DiffuseColorShaderWrapper
    Private _DiffuseVertexColorShader As DiffuseVertexColorShaderWrapper
    Private _DiffuseMaxVertexColorShader As DiffuseMaxVertexColorShaderWrapper
    Private _PlainColorLineShader As PlainColorLineShaderWrapper
    Private _PlainVertexColorLineShader As PlainVertexColorLineShaderWrapper
    Private _BackgroundShader As BackgroundShaderWrapper
    Private _SRVtoScreenQuadShader As SRVtoScreenQuadShaderWrapper

    'RasterizerState
    Private _RasterizerModeSolidCw As RasterizerState
    ''' <summary>
    ''' All six states have culling off, so the winding flag only decides which faces count as
    ''' front; the Cw or Ccw variant is picked from the camera's handedness.
    ''' </summary>
    Private _RasterizerModeSolidCcw As RasterizerState
    Private _RasterizerModeWireframeCw As RasterizerState
    Private _RasterizerModeWireframeCcw As RasterizerState
    Private _RasterizerModeBiasedWireframeCw As RasterizerState
    Private _RasterizerModeBiasedWireframeCcw As RasterizerState

    'DepthState (old DepthStencilState)
    Private _OutputMergerZTestEnabled As DepthStencilState
    ''' <summary>
    ''' Enabled tests with Less, Disabled turns depth off entirely, Overlay tests with LessEqual so
    ''' a fragment at exactly the stored depth still passes.
    ''' </summary>
    Private _OutputMergerZTestDisabled As DepthStencilState
    Private _OutputMergerZTestOverlay As DepthStencilState

    'BlendState for 2D overlay
    Private _OverlayBlendState As BlendState

    ''' <summary>
    ''' A single white brush bound to the overlay's Direct2D target; it is recreated whenever that
    ''' target is resized.
    ''' </summary>
    Private _SolidBrush As SlimDX.Direct2D.SolidColorBrush

    ''' <summary>
    ''' Used only when the background is disabled; with a background enabled Clear skips the color
    ''' clear and draws the gradient instead.
    ''' </summary>
    Private _ClearColor As Color4
    Private _DefaultLineWidth As Integer = 4
    ''' <summary>
    ''' _DefaultDepthBias feeds the initial biased wireframe states; _DepthBias records the bias of
    ''' the states currently built, which SetDepthBias can change without touching the default.
    ''' </summary>
    Private _DefaultDepthBias As Integer = -3200
    Private _DepthBias As Integer = -3200

    'Error management
    Private _LastError As EngineResult = EngineResult.OK

    'Previous view management (circular buffer)
    Private _PreviousTarget(15) As Vector3
    ''' <summary>
    ''' Ring buffer of 16 views (indices 0 to 15); _PreviousViewWrite is the slot of the latest save
    ''' and _PreviousViewRead the slot PreviousView restores next.
    ''' </summary>
    Private _PreviousZoom(15) As Single
    Private _PreviousRotation(15) As Quaternion
    Private _PreviousViewWrite As Integer
    Private _PreviousViewRead As Integer

    ''' <summary>
    ''' When True, wheel zooming changes the camera without adding an entry to the previous-view
    ''' ring.
    ''' </summary>
    Private _ExcludeMouseWheel As Boolean = False

    'pan management
    Private _PanStartPosition As Drawing.Point
    ''' <summary>
    ''' Snapshot taken by PanByMouseStart; each drag is computed from this start state rather than
    ''' from the previous drag step.
    ''' </summary>
    Private _PanStartTarget As Vector3
    Private _PanStartProjection As Matrix
    Private _PanStarted As Boolean = False

    'rotation default
    Private _RotationStarted As Boolean = False

    Public Property ClearColor() As Drawing.Color
        Get
            ' Channels are scaled from 0..1 to 0..255 and rounded by the implicit conversion, e.g.
            ' 0.5 gives 127.5 which rounds to 128; alpha is always returned as 255, and a channel
            ' above 1 would exceed 255 and make FromArgb throw.
            Return Drawing.Color.FromArgb(_ClearColor.Red * 255, _ClearColor.Green * 255, _ClearColor.Blue * 255)
        End Get
        Set(ByVal value As Drawing.Color)
            ' Stored through SlimDX's implicit conversion from System.Drawing.Color to Color4.
            _ClearColor = value
        End Set
    End Property

    Public Property EnableBackground() As Boolean
        Get
            Return _BackgroundEnabled
        End Get
        Set(ByVal value As Boolean)
            _BackgroundEnabled = value
        End Set
    End Property

    Public Property SelectedBackground() As Integer
        Get
            Return _SelectedBackground
        End Get
        Set(ByVal value As Integer)
            ' Only 1 and 2 are kept; every other value, such as -1 or 5, selects background 0, so
            ' Clear never indexes outside _Background.
            Select Case value
                Case 1
                    _SelectedBackground = 1
                Case 2
                    _SelectedBackground = 2
                Case Else
                    _SelectedBackground = 0
            End Select
        End Set
    End Property

    Public Property LightColor() As Drawing.Color
        Get
            ' Rebuilds a Drawing.Color from the per-frame buffer's light color with the same
            ' 0..255 scaling and rounding as ClearColor.
            Return Drawing.Color.FromArgb(_PerFrame.LightColor.Red * 255, _PerFrame.LightColor.Green * 255, _PerFrame.LightColor.Blue * 255)
        End Get
        Set(ByVal value As Drawing.Color)
            _PerFrame.LightColor = value
        End Set
    End Property

    Public Property AmbientIntensity() As Single
        Get
            Return _PerFrame.AmbientIntensity
        End Get
        Set(ByVal value As Single)
            _PerFrame.AmbientIntensity = value
        End Set
    End Property

    Public Property RightHanded() As Boolean
        Get
            Return _Camera.RightHanded
        End Get
        Set(ByVal value As Boolean)
            ' Both cameras are switched together so the inset is projected with the same
            ' handedness as the main view.
            _Camera.RightHanded = value
            _CameraChild.RightHanded = value
        End Set
    End Property

    Public Property Ortho() As Boolean
        Get
            Return _Camera.Ortho
        End Get
        Set(ByVal value As Boolean)
            ' Only the main camera follows this setting; the inset camera stays orthographic as
            ' set in the constructor.
            _Camera.Ortho = value
        End Set
    End Property

    Public ReadOnly Property Rotation() As Quaternion
        Get
            ' SyncOutput is the same quaternion stored in the previous-view ring and copied to the
            ' inset camera by SetRenderTarget(1).
            Return _Camera.SyncOutput
        End Get
    End Property

    Public Property Target() As Vector3
        Get
            Return _Camera.Target
        End Get
        Set(ByVal value As Vector3)
            ' The current view is saved before the change so PreviousView can return to it.
            SavePreviousView()
            _Camera.Target = value
        End Set
    End Property

    Public Property Zoom() As Single
        Get
            Return _Camera.ZoomValue
        End Get
        Set(ByVal value As Single)
            ' Saves the view first, as Target does, so a programmatic zoom can be undone with
            ' PreviousView.
            SavePreviousView()
            _Camera.ZoomValue = value
        End Set
    End Property

    Public Property ExcludeMouseWheel() As Boolean
        Get
            Return _ExcludeMouseWheel
        End Get
        Set(ByVal value As Boolean)
            _ExcludeMouseWheel = value
        End Set
    End Property

    Public Property DefaultLineWidth() As Integer
        Get
            Return _DefaultLineWidth
        End Get
        Set(ByVal value As Integer)

            _DefaultLineWidth = value
            ' Besides storing the default, pushes the width straight into the viewport constant
            ' buffer.
            SetLineWidth(value)

        End Set
    End Property

    Public Property DefaultDepthBias() As Integer
        Get
            Return _DefaultDepthBias
        End Get
        Set(ByVal value As Integer)

            _DefaultDepthBias = value
            ' Rebuilds both biased wireframe states with the new bias, which also updates
            ' _DepthBias.
            UpdateBiasedRasterizerStates(value)

        End Set
    End Property

    Public ReadOnly Property View() As Matrix
        Get
            Return _Camera.View
        End Get
    End Property

    Public ReadOnly Property Projection() As Matrix
        Get
            Return _Camera.Projection
        End Get
    End Property

    Public ReadOnly Property ViewProjection() As Matrix
        Get
            Return _Camera.ViewProjection
        End Get
    End Property

    Public ReadOnly Property Direct2DRenderTarget() As SlimDX.Direct2D.RenderTarget
        Get
            ' Begin2D and End2D request and release the overlay surface; End2D then composites it
            ' over the main view.
            Return _2DOverlay.D2DTarget
        End Get
    End Property

    Public ReadOnly Property Direct2DBrush() As SolidColorBrush
        Get
            Return _SolidBrush
        End Get
    End Property

    Public ReadOnly Property DirectWriteFactory() As SlimDX.DirectWrite.Factory
        Get
            Return _2DOverlay.DirectWriteFactory
        End Get
    End Property

    Public ReadOnly Property LastError() As EngineResult
        Get
            Return _LastError
        End Get
    End Property

    Public Sub New(dX11Device As DX11Device, c As System.Windows.Forms.Control, Optional verbose As Boolean = False)
        MyBase.New()

        ' A missing device aborts at once with InvalidDevice; every other field stays Nothing,
        ' which Dispose tolerates.
        If (dX11Device Is Nothing) Then
            _LastError = EngineResult.InvalidDevice
            Console.WriteLine("Scene.New: Invalid device.")
            Return
        End If

        'Device
        _DX11Device = dX11Device
        _D3D11Device = dX11Device.D3D11Device
        _D3D11Context = dX11Device.D3D11Device.ImmediateContext

        'SwapChain
        _DeviceSwapChain = New DeviceSwapChain(dX11Device, DeviceSwapChain.DefaultDescription(c))
        ' Each creation step below copies the component's LastError and returns on failure,
        ' leaving later fields Nothing; because Dispose checks each field for Nothing, a partly
        ' built scene can still be disposed.
        If (_DeviceSwapChain.LastError <> EngineResult.OK) Then
            _LastError = _DeviceSwapChain.LastError
            Console.WriteLine("Scene.New: Failed to create the SwapChain.")
            Return
        End If
        Console.WriteLine("Scene.New: SwapChain created.")

        'MainRenderTarget
        _MainView = New Direct3DTarget(dX11Device, _DeviceSwapChain.DXGISwapChain, c.ClientSize.Width, c.ClientSize.Height)
        ' The main target takes its size from the control's client area at construction time;
        ' OnResize rebuilds it later.
        If (_MainView.LastError <> EngineResult.OK) Then
            _LastError = _MainView.LastError
            Console.WriteLine("Scene.New: Failed to create the main RenderTarget.")
            Return
        End If
        Console.WriteLine("Scene.New: Main RenderTarget created.")
        Console.WriteLine("Scene.New: Main ViewPort created.")
        Console.WriteLine("Scene.New: Main View:  w " & _MainView.Width.ToString() & " h " & _MainView.Height.ToString())

        'MainDepthTarget
        _MainDepth = New DepthTarget(dX11Device, DepthTarget.DefaultDescription(_MainView.D3D11ViewPort))
        ' The depth description is derived from the main viewport, so the depth buffer matches the
        ' back buffer size.
        If (_MainDepth.LastError <> EngineResult.OK) Then
            _LastError = _MainDepth.LastError
            Console.WriteLine("Scene.New: Failed to create the main DepthTarget.")
            Return
        End If
        Console.WriteLine("Scene.New: Main DepthTarget created.")
        Console.WriteLine("Scene.New: Main DepthBuffer: w " & _MainDepth.Width.ToString() & " h " & _MainDepth.Height.ToString())

        'ChildViewTarget
        _ChildViewOffset = New Drawing.Point(0, _MainView.Height - 200)
        ' The inset is 200 by 200 at the bottom-left, e.g. an 800 by 600 main view gives offset
        ' (0, 400).
        _ChildView = New ChildViewTarget(_DX11Device, _ChildViewOffset, New Drawing.Size(200, 200), _MainView.D3D11ViewPort)
        If (_ChildView.LastError <> EngineResult.OK) Then
            _LastError = _ChildView.LastError
            Console.WriteLine("Scene.New: Failed to create the child RenderTarget.")
            Return
        End If
        Console.WriteLine("Scene.New: Child RenderTarget created.")
        Console.WriteLine("Scene.New: Child ViewPort created.")
        Console.WriteLine("Scene.New: Child View: w " & _ChildView.Width.ToString() & " h " & _ChildView.Height.ToString())

        'ChildDepthTarget
        _ChildDepth = New DepthTarget(dX11Device, DepthTarget.DefaultDescription(_ChildView.TargetVP))
        ' The inset depth buffer is sized from the inset viewport, not the main one.
        If (_ChildDepth.LastError <> EngineResult.OK) Then
            _LastError = _ChildDepth.LastError
            Console.WriteLine("Scene.New: Failed to create the child DepthTarget.")
            Return
        End If
        Console.WriteLine("Scene.New: Child DepthTarget created.")
        Console.WriteLine("Scene.New: Child DepthBuffer: w " & _ChildDepth.Width.ToString() & " h " & _ChildDepth.Height.ToString())

        'PerFrame constant buffer
        _PerFrame = New PerFrameBuffer(dX11Device)
        If (_PerFrame.LastError <> EngineResult.OK) Then
            _LastError = _PerFrame.LastError
            Console.WriteLine("Scene.New: Failed to create the PerFrame buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerFrame buffer created.")

        ' Applying once here binds the buffer; later frames only call Update on it.
        _PerFrame.Apply()
        If (_PerFrame.LastError <> EngineResult.OK) Then
            _LastError = _PerFrame.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerFrame buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerFrame buffer applied.")

        'PerObject constant buffer
        _PerObject = New PerObjectBuffer(dX11Device)
        If (_PerObject.LastError <> EngineResult.OK) Then
            _LastError = _PerObject.LastError
            Console.WriteLine("Scene.New: Failed to create the PerObject buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerObject buffer created.")

        _PerObject.Apply()
        If (_PerObject.LastError <> EngineResult.OK) Then
            _LastError = _PerObject.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerObject buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerObject buffer applied.")

        'PerMaterial constant buffer
        _PerMaterial = New PerMaterialBuffer(dX11Device)
        If (_PerMaterial.LastError <> EngineResult.OK) Then
            _LastError = _PerMaterial.LastError
            Console.WriteLine("Scene.New: Failed to create the PerMaterial buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerMaterial buffer created.")

        _PerMaterial.Apply()
        If (_PerMaterial.LastError <> EngineResult.OK) Then
            _LastError = _PerMaterial.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerMaterial buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerMaterial buffer applied.")

        'ViewportData constant buffer
        _ViewportData = New ViewportDataBuffer(dX11Device, _MainView.Width, _MainView.Height)
        ' Starts with the main view size; OnResize keeps it in step with the client area.
        If (_ViewportData.LastError <> EngineResult.OK) Then
            _LastError = _ViewportData.LastError
            Console.WriteLine("Scene.New: Failed to create the ViewportData buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: ViewportData buffer created.")

        _ViewportData.Apply()
        If (_ViewportData.LastError <> EngineResult.OK) Then
            _LastError = _ViewportData.LastError
            Console.WriteLine("Scene.New: Failed to apply the ViewportData buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: ViewportData buffer applied.")

        'Main Camera
        _Camera = New TrackballCamera(_MainView.Width, _MainView.Height, 0.2F, 200.0F)
        Console.WriteLine("Scene.New: Main camera created.")
        'Child Camera
        _CameraChild = New TrackballCameraChild(_ChildView.Width, _ChildView.Height, 0.2F, 200.0F)
        ' Both cameras share the near and far planes 0.2 and 200; the inset is made orthographic
        ' here and never changed by the Ortho property.
        _CameraChild.Ortho = True
        Console.WriteLine("Scene.New: Child camera created.")

        'Background
        _Background(0) = New Background(dX11Device, BG0_TOP, BG0_BOT)
        ' The three backgrounds are built in index order; a failure in any one aborts construction
        ' with that background's error.
        If (_Background(0).LastError <> EngineResult.OK) Then
            _LastError = _Background(0).LastError
            Console.WriteLine("Scene.New: Failed to create the background.")
            Return
        Else
            Console.WriteLine("Scene.New: Background created.")
        End If
        _Background(1) = New Background(dX11Device, BG1_TOP, BG1_BOT)
        If (_Background(1).LastError <> EngineResult.OK) Then
            _LastError = _Background(1).LastError
            Console.WriteLine("Scene.New: Failed to create the background.")
            Return
        Else
            Console.WriteLine("Scene.New: Background created.")
        End If
        _Background(2) = New Background(dX11Device, BG2_TOP, BG2_BOT)
        If (_Background(2).LastError <> EngineResult.OK) Then
            _LastError = _Background(2).LastError
            Console.WriteLine("Scene.New: Failed to create the background.")
            Return
        Else
            Console.WriteLine("Scene.New: Background created.")
        End If
        ' Starts on background 0 with backgrounds enabled, so the first Clear draws the gradient
        ' rather than clearing to _ClearColor.
        _SelectedBackground = 0
        _BackgroundEnabled = True

        'Overlay
        _2DOverlay = New Direct2DTarget(dX11Device, _MainView.Width, _MainView.Height)
        ' The overlay surface matches the main view size so its composite covers the whole window.
        If (_2DOverlay.LastError <> EngineResult.OK) Then
            _LastError = _2DOverlay.LastError
            Console.WriteLine("Scene.New: Failed to create the Direct2D target.")
            Return
        End If
        Console.WriteLine("Scene.New: Direct2D target created.")

        ' A brush failure is only logged; construction continues and LastError is not changed.
        If Not CreateOrUpdateBrushes() Then
            Console.WriteLine("Scene.New: Failed to create the Direct2D brush(es).")
        Else
            Console.WriteLine("Scene.New: Direct2D brush(es) created.")
        End If

        'RasterizerStates
        If Not CreateRasterizerStates() Then
            ' The state helpers set _LastError themselves before returning False, so the early
            ' returns here leave the cause recorded.
            Console.WriteLine("Scene.New: Failed to create RasterizerState(s).")
            Return
        Else
            Console.WriteLine("Scene.New: RaterizerState(s) created.")
        End If

        'DepthStates
        If Not CreateDepthStencilStates() Then
            Console.WriteLine("Scene.New: Failed to create DepthStencilState(s).")
            Return
        Else
            Console.WriteLine("Scene.New: DepthStencilState(s) created.")
        End If

        'BlendStates
        If Not CreateBlendStates() Then
            Console.WriteLine("Scene.New: Failed to create BlendState(s).")
            Return
        Else
            Console.WriteLine("Scene.New: BlendState(s) created.")
        End If

        'ShaderManagement
        _ShaderManagement = New ShaderManagement(dX11Device, ShaderFlags.None, ShaderManagement.ShaderModel.Model_4_1, verbose)

        'Shader wrappers
        _PlainColorShader = New PlainColorShaderWrapper(_ShaderManagement)
        _PlainVertexColorShader = New PlainVertexColorShaderWrapper(_ShaderManagement)
        _DiffuseColorShader = New DiffuseColorShaderWrapper(_ShaderManagement)
        _DiffuseVertexColorShader = New DiffuseVertexColorShaderWrapper(_ShaderManagement)
        _DiffuseMaxVertexColorShader = New DiffuseMaxVertexColorShaderWrapper(_ShaderManagement)
        _PlainColorLineShader = New PlainColorLineShaderWrapper(_ShaderManagement)
        _PlainVertexColorLineShader = New PlainVertexColorLineShaderWrapper(_ShaderManagement)

        'Others Shader wrappers
        _BackgroundShader = New BackgroundShaderWrapper(_ShaderManagement)
        _SRVtoScreenQuadShader = New SRVtoScreenQuadShaderWrapper(_ShaderManagement)

        ' Binds the main targets and viewport so the context is in a usable state before the first
        ' Clear.
        ApplyRenderTargetAndViewPort()

        ' Disposing the device also disposes this scene; Dispose removes the handler again.
        AddHandler dX11Device.Disposing, AddressOf Dispose

        ' Must run after the main camera exists, because it seeds all 16 ring slots from the
        ' camera's current view.
        InitializePreviousViewBuffer()

    End Sub

    ''' <summary>
    ''' Rebuilds every size-dependent resource for a new client area; the main target, swap chain,
    ''' depth, camera, viewport buffer, inset placement and overlay are updated in that order.
    ''' </summary>
    Public Sub OnResize(clientWidth As Integer, clientHeight As Integer)

        ' Sizes below 1, such as a minimized window reporting 0, are raised to 1 so no zero-sized
        ' target is built.
        If (clientWidth < 1) Then
            clientWidth = 1
        End If
        If (clientHeight < 1) Then
            clientHeight = 1
        End If

        If _MainView IsNot Nothing Then
            ' The main view is built on the swap chain, so it is released before the swap chain
            ' resize and recreated from it afterwards.
            _MainView.Dispose()
        End If

        _DeviceSwapChain.OnResize()
        _MainView = New Direct3DTarget(_DX11Device, _DeviceSwapChain.DXGISwapChain, clientWidth, clientHeight)
        ' Depth buffer and camera both take the new viewport, keeping their size and aspect ratio
        ' matched to the new back buffer.
        _MainDepth.OnResize(_MainView.D3D11ViewPort)
        _Camera.OnResize(_MainView.D3D11ViewPort)
        _ViewportData.Update(clientWidth, clientHeight)

        ' The inset keeps its size and stays at the bottom-left, e.g. a height change to 480 with
        ' a 200 high inset moves the offset to (0, 280).
        _ChildViewOffset = New Drawing.Point(0, _MainView.Height - _ChildView.Height)
        _ChildView.OnResize(_ChildViewOffset, _MainView.D3D11ViewPort)

        _2DOverlay.OnResize(clientWidth, clientHeight)
        ' Recreated because the brush belongs to the overlay's Direct2D target, which was just
        ' resized.
        CreateOrUpdateBrushes()

    End Sub

    ''' <summary>
    ''' Starts a frame: clears targets, binds the main view, then draws the selected background with
    ''' depth testing off so it sits behind all later 3D drawing.
    ''' </summary>
    Public Sub Clear()

        ' Restore the back and depth buffer and viewport to the OM stage
        If (Not _BackgroundEnabled) Then _MainView.Clear(_ClearColor)
        ' Depth is cleared every frame; the color clear is skipped when the background is enabled.
        _MainDepth.Clear()

        ' The inset is cleared to fully transparent black; with the overlay blend state in End3D,
        ' alpha 0 pixels leave the main view underneath unchanged.
        _ChildView.Clear(New Color4(0.0F, 0.0F, 0.0F, 0.0F))
        _ChildDepth.Clear()

        ' Re-binds the main targets because a previous frame may have left the inset targets bound
        ' through SetRenderTarget(1).
        _D3D11Context.OutputMerger.SetTargets(_MainDepth.BufferDSV, _MainView.D3D11RenderTarget)
        _D3D11Context.Rasterizer.SetViewports(_MainView.D3D11ViewPort)
        ' No blending and no depth test, so the background overwrites the back buffer without
        ' writing depth.
        _D3D11Context.OutputMerger.BlendState = Nothing
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestDisabled
        ' Right-handed cameras use the counter-clockwise front-face state, left-handed ones the
        ' clockwise state.
        If _Camera.RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCcw
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCw
        End If

        ' The background buffer, then the background shader, are applied before the draw call that
        ' uses them.
        If (_BackgroundEnabled) Then
            _Background(_SelectedBackground).Apply()
            _BackgroundShader.Apply()
            _Background(_SelectedBackground).Draw()
        End If

    End Sub

    ''' <summary>
    ''' Switches to depth-tested drawing and loads the main camera into the per-frame and per-object
    ''' buffers; Clear must have run before it so the main targets are bound.
    ''' </summary>
    Public Sub Begin3D()
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestEnabled

        ' Receives the view-projection, the negated camera direction and the camera position of
        ' the main camera.
        _PerFrame.Update(_Camera.ViewProjection, -_Camera.Direction, _Camera.Position)
        _PerObject.ViewProjection = _Camera.ViewProjection
        ' Later SetShader calls use no per-object world matrix until SetTransformation or
        ' TransformationOn sets the flag.
        _ObjToWorld = False

    End Sub

    ''' <summary>
    ''' Ends 3D drawing by re-binding the main targets and compositing the inset texture over the
    ''' main view with alpha blending and depth off.
    ''' </summary>
    Public Sub End3D()

        ' Restore the back and depth buffer and viewport to the OM stage
        _D3D11Context.OutputMerger.SetTargets(_MainDepth.BufferDSV, _MainView.D3D11RenderTarget)
        _D3D11Context.Rasterizer.SetViewports(_MainView.D3D11ViewPort)
        ' Source-alpha blending lets the transparent clear color of the inset show the main view
        ' through wherever nothing was drawn.
        _D3D11Context.OutputMerger.BlendState = _OverlayBlendState
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestDisabled
        If _Camera.RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCcw
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCw
        End If

        ' The inset's texture is applied, then the screen quad shader, then the quad draw, in the
        ' same apply-then-draw order as the background.
        _ChildView.Apply()
        _SRVtoScreenQuadShader.Apply()
        _ChildView.Draw()

    End Sub

    ''' <summary>
    ''' Direct2D drawing is done onto the overlay surface requested here; blending is turned off
    ''' while the surface is held.
    ''' </summary>
    Public Sub Begin2D()
        _D3D11Context.OutputMerger.BlendState = Nothing
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestEnabled
        _2DOverlay.Request2DSurface()

    End Sub

    ''' <summary>
    ''' Releases the overlay surface and composites it over the main view with the alpha blend state
    ''' and depth testing off.
    ''' </summary>
    Public Sub End2D()
        _2DOverlay.Release2DSurface()
        _D3D11Context.OutputMerger.BlendState = _OverlayBlendState
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestDisabled
        _2DOverlay.Apply()
        _SRVtoScreenQuadShader.Apply()
        _2DOverlay.Draw()

    End Sub

    ''' <summary>
    ''' Shows the finished frame; everything drawn since Clear, including both composites, is
    ''' presented in one step.
    ''' </summary>
    Public Sub Present()
        _DeviceSwapChain.Present()
    End Sub

    ''' <summary>
    ''' Rebuilds the biased wireframe states with this bias but leaves DefaultDepthBias as it was.
    ''' </summary>
    Public Sub SetDepthBias(depthBias As Integer)

        UpdateBiasedRasterizerStates(depthBias)

    End Sub


    ''' <summary>
    ''' Writes the width into the viewport buffer and uploads it at once, so it applies to line
    ''' shaders used after this call.
    ''' </summary>
    Public Sub SetLineWidth(lineWidth As Integer)

        _ViewportData.LineWidth = lineWidth
        _ViewportData.Update()

    End Sub

    ''' <summary>
    ''' Both overloads only update the material buffer; they affect draws issued after the call.
    ''' </summary>
    Public Sub SetMaterial(material As Material9)

        _PerMaterial.Update(material)

    End Sub

    Public Sub SetMaterial(matColor As System.Drawing.Color)

        _PerMaterial.Update(matColor)

    End Sub

    ''' <summary>
    ''' Chooses where following draws go: 1 selects the inset targets and camera, any other value
    ''' the main view and camera.
    ''' </summary>
    Public Sub SetRenderTarget(num As Integer)

        Select Case num
            Case 1

                ' The inset depth buffer is bound with the inset color target and its own
                ' viewport, so inset drawing never touches main-view depth.
                _D3D11Context.OutputMerger.SetTargets(_ChildDepth.BufferDSV, _ChildView.BufferRTV)
                _D3D11Context.Rasterizer.SetViewports(_ChildView.TargetVP)

                ' Copies the main camera's rotation into the inset camera before its matrices are
                ' used, so the inset follows the current orientation.
                _CameraChild.Sync(_Camera.SyncOutput)

                _PerFrame.Update(_CameraChild.ViewProjection, -_CameraChild.Direction, _CameraChild.Position)
                _PerObject.ViewProjection = _CameraChild.ViewProjection
                _ObjToWorld = False

            ' Mirrors Begin3D's buffer updates so switching back restores the main camera's
            ' matrices.
            Case Else

                _D3D11Context.OutputMerger.SetTargets(_MainDepth.BufferDSV, _MainView.D3D11RenderTarget)
                _D3D11Context.Rasterizer.SetViewports(_MainView.D3D11ViewPort)

                _PerFrame.Update(_Camera.ViewProjection, -_Camera.Direction, _Camera.Position)
                _PerObject.ViewProjection = _Camera.ViewProjection
                _ObjToWorld = False

        End Select

    End Sub

    ''' <summary>
    ''' Picks the wrapper for the preset and passes the current _ObjToWorld flag, so
    ''' SetTransformation must come before this call for a world matrix to take effect.
    ''' </summary>
    Public Sub SetShader(layout As VertexLayout, preset As ShaderPreset)

        Select Case preset
            Case ShaderPreset.PlainColor
                _PlainColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPreset.PlainVertexColor
                _PlainVertexColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPreset.DiffuseColor
                _DiffuseColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPreset.DiffuseVertexColor
                _DiffuseVertexColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPreset.MaxVertexColor
                _DiffuseMaxVertexColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPreset.PlainColorLine
                _PlainColorLineShader.Apply(layout, _ObjToWorld)

            Case ShaderPreset.PlainVertexColorLine
                _PlainVertexColorLineShader.Apply(layout, _ObjToWorld)

            ' Unknown presets fall back to the plain color shader and then unbind the pixel
            ' shader, so draws with it produce no color output.
            Case Else
                _PlainColorShader.Apply(layout, _ObjToWorld)
                _D3D11Context.PixelShader.Set(Nothing)

        End Select

    End Sub

    ''' <summary>
    ''' Uploads the object-to-world matrix and turns its use on for the next SetShader call.
    ''' </summary>
    Public Sub SetTransformation(toWorld As Matrix)

        _PerObject.Update(toWorld)
        _ObjToWorld = True

    End Sub

    ''' <summary>
    ''' TransformationOff and TransformationOn only flip the flag; the matrix last sent by
    ''' SetTransformation stays in the buffer.
    ''' </summary>
    Public Sub TransformationOff()
        _ObjToWorld = False
    End Sub

    Public Sub TransformationOn()
        _ObjToWorld = True
    End Sub


    ''' <summary>
    ''' These three mode switches pick the state variant whose front-face winding matches the main
    ''' camera's handedness.
    ''' </summary>
    Public Sub ModeSolid()

        If _Camera.RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCcw
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCw
        End If

    End Sub

    Public Sub ModeWireframe()

        If _Camera.RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeWireframeCcw
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeWireframeCw
        End If

    End Sub

    ''' <summary>
    ''' The biased wireframe uses the current depth bias; a negative bias such as the default -3200
    ''' moves line depth towards the viewer so lines win over coincident solid faces under the Less
    ''' test.
    ''' </summary>
    Public Sub ModeBiasedWireframe()

        If _Camera.RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeBiasedWireframeCcw
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeBiasedWireframeCw
        End If

    End Sub

    ''' <summary>
    ''' These three only swap the depth state; they do not touch blending or targets.
    ''' </summary>
    Public Sub ZTestDisabled()

        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestDisabled

    End Sub

    Public Sub ZTestEnabled()

        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestEnabled

    End Sub

    Public Sub ZTestOverlay()

        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestOverlay

    End Sub


    ''' <summary>
    ''' Starts a mouse pan without touching the view; the history entry is deferred until the first
    ''' drag.
    ''' </summary>
    Public Sub PanByMouseStart(position As Drawing.Point)

        _PanStartPosition = position
        _PanStartTarget = _Camera.Target
        _PanStartProjection = _Camera.Projection
        _PanStarted = True

    End Sub

    ''' <summary>
    ''' Only the first drag after a start saves a history entry, so a whole drag gesture adds one
    ''' entry; the pan is recomputed from the start snapshot each time.
    ''' </summary>
    Public Sub PanByMouseDrag(position As Drawing.Point)

        If _PanStarted Then

            SavePreviousView()
            _PanStarted = False

        End If

        _Camera.PanByMouseMove(_PanStartPosition, position, _PanStartTarget, _PanStartProjection)

    End Sub

    Public Sub PanByMouseEnd()

        ' Clears the flag, so a start followed by an end without any drag leaves no history entry.
        _PanStarted = False

    End Sub


    ''' <summary>
    ''' Rotation follows the same pattern as panning: the camera is told where the drag began, and
    ''' history is saved on the first drag.
    ''' </summary>
    Public Sub RotateByMouseStart(position As Drawing.Point)

        _Camera.RotateByMouseStart(position)
        _RotationStarted = True

    End Sub

    Public Sub RotateByMouseDrag(position As Drawing.Point)

        If _RotationStarted Then

            SavePreviousView()
            _RotationStarted = False

        End If

        _Camera.RotateByMouseDrag(position)

    End Sub

    ''' <summary>
    ''' Ends the camera's rotation and clears the flag so a following drag without a new start saves
    ''' no entry.
    ''' </summary>
    Public Sub RotateByMouseEnd()

        _Camera.RotateByMouseEnd()
        _RotationStarted = False

    End Sub

    ''' <summary>
    ''' Each wheel step saves an entry unless the wheel is excluded, so fast scrolling can fill all
    ''' 16 ring slots.
    ''' </summary>
    Public Sub ZoomByMouseWheel(wheelDelta As Single, speed As Single)

        If _ExcludeMouseWheel = False Then
            SavePreviousView()
        End If
        _Camera.ZoomByMouseWheel(wheelDelta, speed)

    End Sub

    ''' <summary>
    ''' Steps back one entry in the ring each call; see RestorePreviousView.
    ''' </summary>
    Public Sub PreviousView()

        RestorePreviousView()

    End Sub

    ''' <summary>
    ''' Sets the camera directly and records nothing in the ring.
    ''' </summary>
    Public Sub RestoreView(prevRotation As Quaternion, prevZoom As Single, prevTarget As Vector3)

        _Camera.RestoreView(prevRotation, prevZoom, prevTarget)

    End Sub


    ''' <summary>
    ''' Turns the camera to a preset orientation; the Euler triples differ between right- and
    ''' left-handed cameras, and a preset not listed saves a history entry but leaves the camera
    ''' unchanged.
    ''' </summary>
    Public Sub SetView(preset As ViewPreset)

        SavePreviousView()

        If _Camera.RightHanded Then

            Select Case preset

                Case ViewPreset.Top

                    _Camera.SetRotationByEulerAngles(0, 0, 0, True)

                Case ViewPreset.Bottom

                    _Camera.SetRotationByEulerAngles(0, 180, 0, True)

                Case ViewPreset.South

                    _Camera.SetRotationByEulerAngles(0, 90, 0, True)

                Case ViewPreset.North

                    _Camera.SetRotationByEulerAngles(0, -90, 180, True)

                Case ViewPreset.West

                    _Camera.SetRotationByEulerAngles(90, 0, 90, True)

                Case ViewPreset.East

                    _Camera.SetRotationByEulerAngles(-90, 0, -90, True)

                Case ViewPreset.IsoTopSE

                    _Camera.SetRotationByEulerAngles(45, 35, 60, True)

                Case ViewPreset.IsoTopSW

                    _Camera.SetRotationByEulerAngles(-45, 35, -60, True)

                Case ViewPreset.IsoTopNW

                    _Camera.SetRotationByEulerAngles(-45, -35, -120, True)

                Case ViewPreset.IsoTopNE

                    _Camera.SetRotationByEulerAngles(45, -35, 120, True)

                Case ViewPreset.IsoBottomSE

                    _Camera.SetRotationByEulerAngles(-45, 145, 120, True)

                Case ViewPreset.IsoBottomSW

                    _Camera.SetRotationByEulerAngles(45, 145, -120, True)

                Case ViewPreset.IsoBottomNW

                    _Camera.SetRotationByEulerAngles(45, -145, -60, True)

                Case ViewPreset.IsoBottomNE

                    _Camera.SetRotationByEulerAngles(-45, -145, 60, True)

            End Select

        Else

            Select Case preset

                Case ViewPreset.Top

                    _Camera.SetRotationByEulerAngles(180.0F, -90.0F, 0, True)

                Case ViewPreset.Bottom

                    _Camera.SetRotationByEulerAngles(0, 90, 0, True)

                Case ViewPreset.South

                    _Camera.SetRotationByEulerAngles(180.0F, 0, 0, True)

                Case ViewPreset.North

                    _Camera.SetRotationByEulerAngles(0, 0, 0, True)

                Case ViewPreset.West

                    _Camera.SetRotationByEulerAngles(90, 0, 0, True)

                Case ViewPreset.East

                    _Camera.SetRotationByEulerAngles(-90, 0, 0, True)

                Case ViewPreset.IsoTopSE

                    _Camera.SetRotationByEulerAngles(135.0F, -35.0F, 0, True)

                Case ViewPreset.IsoTopSW

                    _Camera.SetRotationByEulerAngles(-135.0F, -35.0F, 0, True)

                Case ViewPreset.IsoTopNW

                    _Camera.SetRotationByEulerAngles(-45.0F, -35.0F, 0, True)

                Case ViewPreset.IsoTopNE

                    _Camera.SetRotationByEulerAngles(45.0F, -35.0F, 0, True)

                Case ViewPreset.IsoBottomSE

                    _Camera.SetRotationByEulerAngles(135.0F, 35.0F, 0, True)

                Case ViewPreset.IsoBottomSW

                    _Camera.SetRotationByEulerAngles(-135.0F, 35.0F, 0, True)

                Case ViewPreset.IsoBottomNW

                    _Camera.SetRotationByEulerAngles(-45.0F, 35.0F, 0, True)

                Case ViewPreset.IsoBottomNE

                    _Camera.SetRotationByEulerAngles(45.0F, 35.0F, 0, True)

            End Select

        End If

    End Sub

    Public Sub PanLeft(value As Single)

        SavePreviousView()
        _Camera.PanLeftRight(-value)

    End Sub

    Public Sub PanRight(value As Single)

        SavePreviousView()
        _Camera.PanLeftRight(value)

    End Sub

    Public Sub PanUp(value As Single)

        SavePreviousView()
        _Camera.PanUpDown(value)

    End Sub

    Public Sub PanDown(value As Single)

        SavePreviousView()
        _Camera.PanUpDown(-value)

    End Sub


    ''' <summary>
    ''' ZoomIn passes the negated amount and ZoomOut the positive one, just as PanLeft and PanDown
    ''' negate theirs.
    ''' </summary>
    Public Sub ZoomIn(value As Single)

        SavePreviousView()
        _Camera.ZoomInOut(-value)

    End Sub

    Public Sub ZoomOut(value As Single)

        SavePreviousView()
        _Camera.ZoomInOut(value)

    End Sub

    ''' <summary>
    ''' The ray comes from the main camera only; positions inside the inset are not mapped to the
    ''' inset camera.
    ''' </summary>
    Public Function GetCameraRay(posX As Integer, posY As Integer) As Ray

        Return _Camera.GetRay(posX, posY)

    End Function

    Public Function MainViewProject(position As Vector3) As Drawing.Point

        Dim result As Vector3

        ' Projects with the main camera onto a viewport from (0,0) to the main view size with
        ' depth 0 to 1, giving pixel coordinates relative to the main view.
        result = Vector3.Project(position, 0, 0, _MainView.Width, _MainView.Height, 0, 1, _Camera.ViewProjection)

        ' X and Y are converted to Integer by rounding to nearest (ties to even), not by
        ' truncating.
        Return New Drawing.Point(result.X, result.Y)

    End Function

    Public Function ChildViewProject(position As Vector3) As Drawing.Point

        Dim result As Vector3

        ' Projects with the inset camera into inset pixels, then adds the offset so the point is
        ' in main-view coordinates, e.g. inset center (100, 100) with offset (0, 400) becomes
        ' (100, 500).
        result = Vector3.Project(position, 0, 0, _ChildView.Width, _ChildView.Height, 0, 1, _CameraChild.ViewProjection)
        result.X += _ChildViewOffset.X
        result.Y += _ChildViewOffset.Y

        Return New Drawing.Point(result.X, result.Y)

    End Function


    ''' <summary>
    ''' Used once by the constructor; Clear, End3D and SetRenderTarget bind the same targets
    ''' themselves.
    ''' </summary>
    Private Sub ApplyRenderTargetAndViewPort()

        ' Restore the back and depth buffer and viewport to the OM stage
        _D3D11Context.OutputMerger.SetTargets(_MainDepth.BufferDSV, _MainView.D3D11RenderTarget)
        _D3D11Context.Rasterizer.SetViewports(_MainView.D3D11ViewPort)

    End Sub

    Private Function CreateRasterizerStates() As Boolean

        Dim desc As RasterizerStateDescription
        desc = New RasterizerStateDescription

        ' All four fields are set before each creation because the same description is reused;
        ' leaving one out would carry the value from the previous state.
        Try

            desc.DepthBias = 0
            desc.CullMode = CullMode.None
            desc.FillMode = SlimDX.Direct3D11.FillMode.Solid
            desc.IsFrontCounterclockwise = False
            _RasterizerModeSolidCw = RasterizerState.FromDescription(_D3D11Device, desc)

            desc.DepthBias = 0
            desc.CullMode = CullMode.None
            desc.FillMode = SlimDX.Direct3D11.FillMode.Solid
            desc.IsFrontCounterclockwise = True
            _RasterizerModeSolidCcw = RasterizerState.FromDescription(_D3D11Device, desc)

            desc.DepthBias = 0
            desc.CullMode = CullMode.None
            desc.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            desc.IsFrontCounterclockwise = False
            _RasterizerModeWireframeCw = RasterizerState.FromDescription(_D3D11Device, desc)

            desc.DepthBias = 0
            desc.CullMode = CullMode.None
            desc.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            desc.IsFrontCounterclockwise = True
            _RasterizerModeWireframeCcw = RasterizerState.FromDescription(_D3D11Device, desc)

            ' Only the biased pair gets a depth bias, taken from _DefaultDepthBias at construction
            ' time.
            desc.DepthBias = _DefaultDepthBias
            desc.CullMode = CullMode.None
            desc.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            desc.IsFrontCounterclockwise = False
            _RasterizerModeBiasedWireframeCw = RasterizerState.FromDescription(_D3D11Device, desc)

            desc.DepthBias = _DefaultDepthBias
            desc.CullMode = CullMode.None
            desc.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            desc.IsFrontCounterclockwise = True
            _RasterizerModeBiasedWireframeCcw = RasterizerState.FromDescription(_D3D11Device, desc)

            Return True

        Catch ex As Exception

            _LastError = EngineResult.RasterizerStateCreationFailed
            Console.WriteLine("Scene.CreateRasterizerStates: Error: " & ex.ToString())

            Return False

        End Try


    End Function

    ''' <summary>
    ''' Disposes the current biased pair, then rebuilds both with the given bias; _DepthBias is
    ''' updated only after both creations succeed.
    ''' </summary>
    Private Function UpdateBiasedRasterizerStates(depthBias As Integer) As Boolean

        If _RasterizerModeBiasedWireframeCw IsNot Nothing Then
            _RasterizerModeBiasedWireframeCw.Dispose()
        End If

        If _RasterizerModeBiasedWireframeCcw IsNot Nothing Then
            _RasterizerModeBiasedWireframeCcw.Dispose()
        End If

        Dim desc As RasterizerStateDescription
        desc = New RasterizerStateDescription

        Try

            desc.DepthBias = depthBias
            desc.CullMode = CullMode.None
            desc.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            desc.IsFrontCounterclockwise = False
            _RasterizerModeBiasedWireframeCw = RasterizerState.FromDescription(_D3D11Device, desc)

            desc.DepthBias = depthBias
            desc.CullMode = CullMode.None
            desc.FillMode = SlimDX.Direct3D11.FillMode.Wireframe
            desc.IsFrontCounterclockwise = True
            _RasterizerModeBiasedWireframeCcw = RasterizerState.FromDescription(_D3D11Device, desc)

            _DepthBias = depthBias

            Return True

        Catch ex As Exception

            _LastError = EngineResult.RasterizerStateCreationFailed
            Console.WriteLine("Scene.UpdateBiasedRasterizerStates: Error: " & ex.ToString())

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Depth writes are set to All in every state; with depth disabled no depth is tested or
    ''' written.
    ''' </summary>
    Private Function CreateDepthStencilStates() As Boolean

        Dim desc As DepthStencilStateDescription
        desc = New DepthStencilStateDescription

        Try

            desc.IsDepthEnabled = True
            desc.IsStencilEnabled = False
            desc.DepthWriteMask = DepthWriteMask.All
            desc.DepthComparison = Comparison.Less
            _OutputMergerZTestEnabled = DepthStencilState.FromDescription(_D3D11Device, desc)

            desc.IsDepthEnabled = False
            desc.IsStencilEnabled = False
            desc.DepthWriteMask = DepthWriteMask.All
            desc.DepthComparison = Comparison.Less
            _OutputMergerZTestDisabled = DepthStencilState.FromDescription(_D3D11Device, desc)

            desc.IsDepthEnabled = True
            desc.IsStencilEnabled = False
            desc.DepthWriteMask = DepthWriteMask.All
            ' LessEqual lets a fragment at depth 0.5 pass over a stored 0.5, which Less would
            ' reject.
            desc.DepthComparison = Comparison.LessEqual
            _OutputMergerZTestOverlay = DepthStencilState.FromDescription(_D3D11Device, desc)

            Return True

        Catch ex As Exception

            _LastError = EngineResult.DepthStateCreationFailed
            Console.WriteLine("Scene.CreateDepthStencilStates: Error: " & ex.ToString())

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Color is blended as src times srcAlpha plus dest times (1 - srcAlpha), e.g. alpha 0.25 keeps
    ''' 75 percent of the background; the resulting alpha is the source alpha.
    ''' </summary>
    Private Function CreateBlendStates() As Boolean

        Dim desc As BlendStateDescription
        desc = New BlendStateDescription

        Try

            desc.RenderTargets(0).BlendEnable = True
            desc.RenderTargets(0).SourceBlend = BlendOption.SourceAlpha
            desc.RenderTargets(0).DestinationBlend = BlendOption.InverseSourceAlpha
            desc.RenderTargets(0).BlendOperation = BlendOperation.Add
            desc.RenderTargets(0).SourceBlendAlpha = BlendOption.One
            desc.RenderTargets(0).DestinationBlendAlpha = BlendOption.Zero
            desc.RenderTargets(0).BlendOperationAlpha = BlendOperation.Add
            desc.RenderTargets(0).RenderTargetWriteMask = ColorWriteMaskFlags.All

            _OverlayBlendState = BlendState.FromDescription(_D3D11Device, desc)

            Return True

        Catch ex As Exception

            _LastError = EngineResult.BlendStateCreationFailed
            Console.WriteLine("Scene.CreateBlendStates: Error: " & ex.ToString())

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Used both at construction and after each overlay resize; the old brush is disposed before a
    ''' new white one is made on the current Direct2D target.
    ''' </summary>
    Private Function CreateOrUpdateBrushes() As Boolean

        If _SolidBrush IsNot Nothing Then
            _SolidBrush.Dispose()
        End If

        Try

            _SolidBrush = New SolidColorBrush(_2DOverlay.D2DTarget, New Color4(1.0F, 1.0F, 1.0F, 1.0F))

            Return True

        Catch ex As Exception

            Console.WriteLine("Scene.CreateOrUpdateBrushes: Error: " & ex.ToString())

            Return False

        End Try


    End Function

    ''' <summary>
    ''' Fills all 16 slots with the starting view, so stepping back past the oldest real entry lands
    ''' on the initial view rather than on empty data.
    ''' </summary>
    Private Sub InitializePreviousViewBuffer()

        _PreviousTarget(0) = _Camera.Target
        _PreviousZoom(0) = _Camera.ZoomValue
        _PreviousRotation(0) = _Camera.SyncOutput

        For i As Integer = 1 To 15

            _PreviousTarget(i) = _PreviousTarget(0)
            _PreviousZoom(i) = _PreviousZoom(0)
            _PreviousRotation(i) = _PreviousRotation(0)

        Next

        _PreviousViewWrite = 0
        _PreviousViewRead = 0

    End Sub

    Private Sub SavePreviousView()

        ' Advances before writing, wrapping 15 back to 0, so after 16 saves the oldest entry is
        ' overwritten.
        If _PreviousViewWrite = 15 Then

            _PreviousViewWrite = 0

        Else

            _PreviousViewWrite = _PreviousViewWrite + 1

        End If

        _PreviousTarget(_PreviousViewWrite) = _Camera.Target
        _PreviousZoom(_PreviousViewWrite) = _Camera.ZoomValue
        _PreviousRotation(_PreviousViewWrite) = _Camera.SyncOutput

        ' The read index jumps to the newest entry, so the next PreviousView returns to the view
        ' just saved.
        _PreviousViewRead = _PreviousViewWrite

    End Sub

    Private Sub RestorePreviousView()

        ' Restores the slot under the read index, then steps it back with wrap; e.g. after one
        ' save write and read are 1, the first PreviousView restores slot 1 and the second
        ' restores slot 0, the initial view.
        _Camera.RestoreView(_PreviousRotation(_PreviousViewRead), _PreviousZoom(_PreviousViewRead), _PreviousTarget(_PreviousViewRead))

        ' The write index is not changed, so a save after stepping back is written after the
        ' newest entry, not after the restored one.
        If _PreviousViewRead = 0 Then

            _PreviousViewRead = 15

        Else

            _PreviousViewRead = _PreviousViewRead - 1

        End If

    End Sub

    ''' <summary>
    ''' Releases the owned objects roughly in reverse order of creation, each only if it was
    ''' created, then lets the base class finish.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If (Not Me.disposed) Then
            If (disposing) Then

                If _DX11Device IsNot Nothing Then
                    ' Unhooks from the device so a later device disposal does not call back into
                    ' this scene.
                    RemoveHandler _DX11Device.Disposing, AddressOf Dispose
                End If

                If _SolidBrush IsNot Nothing Then
                    _SolidBrush.Dispose()
                End If

                If _OverlayBlendState IsNot Nothing Then
                    _OverlayBlendState.Dispose()
                End If

                If _OutputMergerZTestOverlay IsNot Nothing Then
                    _OutputMergerZTestOverlay.Dispose()
                End If
                If _OutputMergerZTestDisabled IsNot Nothing Then
                    _OutputMergerZTestDisabled.Dispose()
                End If
                If _OutputMergerZTestEnabled IsNot Nothing Then
                    _OutputMergerZTestEnabled.Dispose()
                End If

                If _RasterizerModeBiasedWireframeCw IsNot Nothing Then
                    _RasterizerModeBiasedWireframeCw.Dispose()
                End If
                If _RasterizerModeBiasedWireframeCcw IsNot Nothing Then
                    _RasterizerModeBiasedWireframeCcw.Dispose()
                End If

                If _RasterizerModeWireframeCw IsNot Nothing Then
                    _RasterizerModeWireframeCw.Dispose()
                End If
                If _RasterizerModeWireframeCcw IsNot Nothing Then
                    _RasterizerModeWireframeCcw.Dispose()
                End If
                If _RasterizerModeSolidCw IsNot Nothing Then
                    _RasterizerModeSolidCw.Dispose()
                End If
                If _RasterizerModeSolidCcw IsNot Nothing Then
                    _RasterizerModeSolidCcw.Dispose()
                End If

                If _ShaderManagement IsNot Nothing Then
                    _ShaderManagement.Dispose()
                End If

                If _2DOverlay IsNot Nothing Then
                    _2DOverlay.Dispose()
                End If

                If _Background(2) IsNot Nothing Then
                    _Background(2).Dispose()
                End If
                If _Background(1) IsNot Nothing Then
                    _Background(1).Dispose()
                End If
                If _Background(0) IsNot Nothing Then
                    _Background(0).Dispose()
                End If

                If _ViewportData IsNot Nothing Then
                    _ViewportData.Dispose()
                End If

                If _PerMaterial IsNot Nothing Then
                    _PerMaterial.Dispose()
                End If

                If _PerObject IsNot Nothing Then
                    _PerObject.Dispose()
                End If
                If _PerFrame IsNot Nothing Then
                    _PerFrame.Dispose()
                End If

                If _ChildDepth IsNot Nothing Then
                    _ChildDepth.Dispose()
                End If
                If _ChildView IsNot Nothing Then
                    _ChildView.Dispose()
                End If
                If _MainDepth IsNot Nothing Then
                    _MainDepth.Dispose()
                End If
                If _MainView IsNot Nothing Then
                    _MainView.Dispose()
                End If
                If _DeviceSwapChain IsNot Nothing Then
                    _DeviceSwapChain.Dispose()
                End If

            End If
        End If
        ' The base call runs on every path, including when this scene was already disposed.
        MyBase.Dispose(disposing)
    End Sub
End Class
