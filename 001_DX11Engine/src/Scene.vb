' Owns everything needed to draw into one Windows Forms control with a Direct3D 11 device: a swap
' chain, colour and depth targets, three constant buffers, a camera, five shader wrappers, and
' prebuilt rasterizer and depth-stencil states. The constructor builds these in dependency order
' and stops at the first failure, so callers must check LastError before using the scene. A frame
' runs Clear, Begin, then SetMaterial, SetTransformation and SetShader for each object, and
' finally Present. The _ObjToWorld flag is shared state: Begin and TransformationOff clear it,
' SetTransformation sets it, and SetShader passes it on. OnResize rebuilds the colour target and
' rebinds both targets.
Option Explicit On
Option Infer Off
Option Strict On

Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.D3DCompiler

Imports ShaderFlags = SlimDX.D3DCompiler.ShaderFlags
Imports DeviceContext = SlimDX.Direct3D11.DeviceContext

''' <summary>
''' Builds on IsDisposable, whose disposed flag and Dispose(Boolean) chain the override below relies
''' on.
''' </summary>
Public Class Scene
    Inherits IsDisposable

#Region "Private Members"
    ' DirectX Device
    Private _DX11Device As DX11Device
    ''' <summary>
    ''' Immediate context taken once from the device in the constructor; every state change below
    ''' goes through it, so it also affects anything else drawing on the same context.
    ''' </summary>
    Private _D3D11Context As DeviceContext
    ' DirectX SwapChain
    Private _DeviceSwapChain As DeviceSwapChain
    ' DirectX RenderTarget
    Private _Direct3DTarget As Direct3DTarget
    ' DirectX Depth
    Private _DepthTarget As DepthTarget
    ' DirectX Constant Buffers
    Private _PerFrame As PerFrameBuffer
    ''' <summary>
    ''' Receives the camera's ViewProjection in Begin and the world matrix in SetTransformation.
    ''' </summary>
    Private _PerObject As PerObjectBuffer
    ''' <summary>
    ''' Filled by the two SetMaterial overloads.
    ''' </summary>
    Private _PerMaterial As PerMaterialBuffer
    ' Camera
    Private _Camera As Camera
    ' Shader Management
    Private _ShaderManagement As ShaderManagement
    Private _VertexLayout As VertexLayoutType.VertexLayout
    ''' <summary>
    ''' True only between SetTransformation and the next Begin or TransformationOff; SetShader
    ''' passes its current value to the chosen wrapper's Apply.
    ''' </summary>
    Private _ObjToWorld As Boolean = false
    ' Shaders
    Private _PlainColorShader As PlainColorShaderWrapper
    ''' <summary>
    ''' All five wrappers are built from the same _ShaderManagement instance and are selected by
    ''' preset in SetShader.
    ''' </summary>
    Private _PlainVertexColorShader As PlainVertexColorShaderWrapper
    Private _DiffuseColorShader As DiffuseColorShaderWrapper
    Private _DiffuseVertexColorShader As DiffuseVertexColorShaderWrapper
    Private _DiffuseMaxVertexColorShader As DiffuseMaxVertexColorShaderWrapper
    ' Modes
    Private _RasterizerModeWireframeCw As RasterizerState
    ''' <summary>
    ''' All four rasterizer states turn culling off and differ only in fill mode and in which
    ''' winding counts as front-facing; the Ccw pair is chosen when RightHanded is True.
    ''' </summary>
    Private _RasterizerModeWireframeCcw As RasterizerState
    Private _RasterizerModeSolidCw As RasterizerState
    Private _RasterizerModeSolidCcw As RasterizerState
    ''' <summary>
    ''' Depth test on with Comparison.Less; Begin and ZTestEnabled select this one.
    ''' </summary>
    Private _OutputMergerZTestEnabled As DepthStencilState
    ''' <summary>
    ''' Depth test off; in Direct3D 11 this also stops depth writes, whatever the write mask says.
    ''' </summary>
    Private _OutputMergerZTestDisabled As DepthStencilState
    ''' <summary>
    ''' Depth test on with Comparison.LessEqual, so a pixel at the same depth as the stored one
    ''' still passes.
    ''' </summary>
    Private _OutputMergerZTestOverlay As DepthStencilState
#End Region

#Region "Public Properties"
    ' Clear color of the scene
    Private _ClearColor As Color4
    ''' <summary>
    ''' The getter scales each 0..1 channel to 0..255 and drops alpha, so it always returns an
    ''' opaque colour even though the setter keeps alpha; for example Red 0.5 gives CInt(127.5) =
    ''' 128, because CInt rounds half to even.
    ''' </summary>
    Public Property ClearColor As Drawing.Color
        Get
            Return Drawing.Color.FromArgb(CInt(_ClearColor.Red * 255),
                                          CInt(_ClearColor.Green * 255),
                                          CInt(_ClearColor.Blue * 255)
                                         )
        End Get
        Set(value As Drawing.Color)
            _ClearColor = CType (value, Color4)
        End Set
    End Property

    ' Color of the directional light
    Public Property LightColor As Drawing.Color
        Get
            ' Reads the colour held in the per-frame buffer object, so this needs the constructor
            ' to have got past creating _PerFrame; the same channel scaling and alpha loss as
            ' ClearColor apply.
            Return Drawing.Color.FromArgb(CInt(_PerFrame.LightColor.Red * 255),
                                          CInt(_PerFrame.LightColor.Green * 255),
                                          CInt(_PerFrame.LightColor.Blue * 255)
                                         )
        End Get
        Set(value As Drawing.Color)
            ' Stored in the per-frame buffer object rather than in Scene, which keeps no copy of
            ' its own.
            _PerFrame.LightColor = CType (value, Color4)
        End Set
    End Property
    ' Scale factor for the ambient light
    Public Property AmbientIntensity As Single
        Get
            ' Passed through to the per-frame buffer unchanged, with no range check.
            Return _PerFrame.AmbientIntensity
        End Get
        Set(value As Single)
            _PerFrame.AmbientIntensity = value
        End Set
    End Property

    ''' <summary>
    ''' Besides the camera, handedness decides the rasterizer winding in Begin, ModeSolid and
    ''' ModeWireframe, and which preset table SetView uses.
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
    ''' <summary>
    ''' Target and Zoom pass straight through to the camera; Target is also what callers capture as
    ''' startTarget before PanByMouseMove.
    ''' </summary>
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
    ''' <summary>
    ''' All three matrices come from the camera; Begin copies ViewProjection into both the per-frame
    ''' and per-object buffers.
    ''' </summary>
    Public ReadOnly Property ViewProjection As Matrix
        Get
            Return _Camera.ViewProjection
        End Get
    End Property

#End Region

#Region "Public ReadOnly Properties"
    ' Last error
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK
    ''' <summary>
    ''' OK unless a constructor step or one of the state-creation helpers failed; nothing here
    ''' resets it.
    ''' </summary>
    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

#End Region

#Region "Constructors / Destructor"
    ''' <summary>
    ''' Each step uses the objects made before it: the swap chain comes from the control, the render
    ''' target is sized to its ClientSize, the depth target comes from the render target's viewport,
    ''' and the camera from its width and height. On the first failure the step logs, copies the
    ''' component's LastError and exits, leaving every later field Nothing.
    ''' </summary>
    Public Sub New(ByVal dX11Device As DX11Device, c As System.Windows.Forms.Control, Optional ByVal verbose As Boolean = False)
        Dim res As Boolean

        ' Without a device nothing else can be created, so the scene stays empty and reports
        ' InvalidDevice.
        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("Scene.New: Invalid device.")
            Exit Sub
        End If

        _DX11Device = dX11Device
        ' Captured before anything else because ApplyRenderTargetAndViewPort and every per-frame
        ' method use it.
        _D3D11Context = dX11Device.D3D11Device.ImmediateContext

        ' SwapChain
        _DeviceSwapChain = New DeviceSwapChain(dX11Device,
                           DeviceSwapChain.DefaultDescription(c))
        ' Each component reports failure through its own LastError instead of throwing, so every
        ' construction is followed by this same check-and-copy.
        If _DeviceSwapChain.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _DeviceSwapChain.LastError
            Console.WriteLine("Scene.New: Failed to create the SwapChain.")
            Exit Sub
        Else
            Console.WriteLine("Scene.New: SwapChain created.")
        End If

        ' RenderTarget
        _Direct3DTarget = new Direct3DTarget(dX11Device,
                    _DeviceSwapChain.DXGISwapChain,
                    c.ClientSize.Width,
                    c.ClientSize.Height)
        If _Direct3DTarget.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _Direct3DTarget.LastError
            Console.WriteLine("Scene.New: Failed to create the RenderTarget.")
            Exit Sub
        Else
            Console.WriteLine("Scene.New: RenderTargetView created.")
            Console.WriteLine("Scene.New: ViewPort created.")
            Console.WriteLine("Scene.New: TargetView:  w " & _Direct3DTarget.Width.ToString &
                " h " & _Direct3DTarget.Height.ToString)
        End If

        ' DepthStencilBuffer and DepthStencilView
        _DepthTarget = new DepthTarget(
            dX11Device,
            DepthTarget.DefaultDescription(_Direct3DTarget.D3D11ViewPort)
        )
        If _DepthTarget.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _DepthTarget.LastError
            Console.WriteLine("Scene.New: Failed to create the DepthTarget.")
            Exit Sub
        Else
            Console.WriteLine("Scene.New: DepthTarget created.")
            Console.WriteLine("Scene.New: DepthTarget: w " & _DepthTarget.Width.ToString &
                " h " & _DepthTarget.Height.ToString)
        End If

        ' PerFrame buffer

        _PerFrame = new PerFrameBuffer(dX11Device)
        If _PerFrame.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerFrame.LastError
            Console.WriteLine("Scene.New: Failed to create the PerFrame buffer.")
            Exit Sub
        Else
            Console.WriteLine("Scene.New: PerFrame buffer created.")
        End If

        ' Each constant buffer is applied right after it is created, with a second error check,
        ' before the next buffer is made.
        _PerFrame.Apply()
        If _PerFrame.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerFrame.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerFrame buffer.")
            Exit Sub
        Else
            Console.WriteLine("Scene.New: PerFrame buffer applied.")
        End If

        ' PerObject buffer
        _PerObject = new PerObjectBuffer(dX11Device)
        If _PerObject.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerObject.LastError
            Console.WriteLine("Scene.New: Failed to create the PerObject buffer.")
            Exit Sub
        Else
            Console.WriteLine("Scene.New: PerObject buffer created.")
        End If

        _PerObject.Apply()
        If _PerObject.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerObject.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerObject buffer.")
            Exit Sub
        Else
            Console.WriteLine("Scene.New: PerObject buffer applied.")
        End If

        ' PerMaterial buffer
        _PerMaterial = new PerMaterialBuffer(dX11Device)
        If _PerMaterial.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerMaterial.LastError
            Console.WriteLine("Scene.New: Failed to create the PerMaterial buffer.")
            Exit Sub
        Else
            Console.WriteLine("Scene.New: PerMaterial buffer created.")
        End If

        _PerMaterial.Apply()
        If _PerMaterial.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _PerMaterial.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerMaterial buffer.")
            Exit Sub
        Else
            Console.WriteLine("Scene.New: PerMaterial buffer applied.")
        End If

        ' Camera
        ' Currently, width and height equal the viewport's width and height.
        _Camera = new Camera(_Direct3DTarget.Width, _Direct3DTarget.Height, 0.1F, 100)

        Console.WriteLine("Scene.New: Camera created.")


        ' Res and res are the same variable, since Visual Basic names ignore case. The helper has
        ' already set _LastError itself, so it is not copied here.
        Res = CreateRasterizerStates(dX11Device)
        If res = False Then
            Console.WriteLine("Scene.New: Failed to create RasterizerState(s).")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: RaterizerState(s) created.")

        res = CreateDepthStencilStates(dX11Device)
        If res = False Then
            Console.WriteLine("Scene.New: Failed to create DepthStencilState(s).")
            Exit Sub
        End If
        Console.WriteLine("Scene.New: DepthStencilState(s) created.")


        ' Shaders & Layouts
        _ShaderManagement = new ShaderManagement(
            dX11Device,
            ShaderFlags.None,
            ShaderManagement.ShaderModel.Model_4_1,
            verbose
        )

        ' The wrappers are built without any LastError check, unlike the components above.
        _PlainColorShader = New PlainColorShaderWrapper(_ShaderManagement)
        _DiffuseColorShader = New DiffuseColorShaderWrapper(_ShaderManagement)
        _PlainVertexColorShader = New PlainVertexColorShaderWrapper(_ShaderManagement)
        _DiffuseVertexColorShader = New DiffuseVertexColorShaderWrapper(_ShaderManagement)
        _DiffuseMaxVertexColorShader = New DiffuseMaxVertexColorShaderWrapper(_ShaderManagement)


        ' Binds the new targets and viewport once, so the context is ready before the first Clear.
        ' Right after this, Dispose is subscribed to the device's Disposing event.
        ApplyRenderTargetAndViewPort()

        ' Event
        AddHandler dX11Device.Disposing, AddressOf Dispose

    End Sub

    ''' <summary>
    ''' Sizes are clamped to at least 1 because Direct3D 11 cannot create zero-sized resources; a
    ''' minimised window reporting 0 by 0 becomes 1 by 1.
    ''' </summary>
    Public Sub OnResize(width As Integer, height As Integer)

        If width < 1 Then width = 1
        If height < 1 Then height = 1

        ' The old render target is disposed before the swap chain resizes, because DXGI cannot
        ' resize buffers while views of the back buffer are still held.
        If _Direct3DTarget IsNot Nothing Then _Direct3DTarget.Dispose()

        _DeviceSwapChain.OnResize()
    
        ' RenderTarget
        _Direct3DTarget = new Direct3DTarget(_DX11Device, _DeviceSwapChain.DXGISwapChain, width, height)

        ' The depth target must match the colour target's size, so it is resized from the new
        ' viewport.
        _DepthTarget.OnResize(_Direct3DTarget.D3D11ViewPort)

        ' The camera gets the new viewport so its projection follows the new shape.
        _Camera.OnResize(_Direct3DTarget.D3D11ViewPort)

        ' The bound views were released and replaced, so they must be set on the context again.
        ApplyRenderTargetAndViewPort()

    End Sub


    ''' <summary>
    ''' Every field is null-checked because the constructor may have stopped early. Release runs
    ''' roughly in reverse of creation, and the swap chain goes last. The device-event handler added
    ''' in the constructor is removed first, so a later device disposal does not call back into this
    ''' scene.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not MyBase.disposed Then
            If disposing Then
                ' Free other state (managed objects).
                If _DX11Device IsNot Nothing Then RemoveHandler _DX11Device.Disposing, AddressOf Dispose
                If _OutputMergerZTestOverlay IsNot Nothing Then _OutputMergerZTestOverlay.Dispose()
                If _OutputMergerZTestDisabled IsNot Nothing Then _OutputMergerZTestDisabled.Dispose()
                If _OutputMergerZTestEnabled IsNot Nothing Then _OutputMergerZTestEnabled.Dispose()
                If _RasterizerModeWireframeCw IsNot Nothing Then _RasterizerModeWireframeCw.Dispose()
                If _RasterizerModeWireframeCcw IsNot Nothing Then _RasterizerModeWireframeCcw.Dispose()
                If _RasterizerModeSolidCw IsNot Nothing Then _RasterizerModeSolidCw.Dispose()
                If _RasterizerModeSolidCcw IsNot Nothing Then _RasterizerModeSolidCcw.Dispose()

                If _ShaderManagement IsNot Nothing Then _ShaderManagement.Dispose()
                If _PerMaterial IsNot Nothing Then _PerMaterial.Dispose()
                If _PerObject IsNot Nothing Then _PerObject.Dispose()
                If _PerFrame IsNot Nothing Then _PerFrame.Dispose()
                If _DepthTarget IsNot Nothing Then _DepthTarget.Dispose()
                If _Direct3DTarget IsNot Nothing Then _Direct3DTarget.Dispose()
                If _DeviceSwapChain IsNot Nothing Then _DeviceSwapChain.Dispose()
            End If
        End If

        ' Call MyBase.Dispose(disposing) to dispose of base class objects.
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' One description is reused and all four fields are set again before each state is created.
    ''' With culling off, IsFrontCounterclockwise only decides which side counts as front, not what
    ''' gets drawn. Any exception sets _LastError and returns False, and states already created stay
    ''' in their fields for Dispose to release.
    ''' </summary>
    Private Function CreateRasterizerStates(ByVal dX11Device As DX11Device) As Boolean

        Dim rasterizerDescription As RasterizerStateDescription = New RasterizerStateDescription()
        Try
            ' CullMode = None, FillMode = Wireframe, IsFrontCounterclockwise = False
            rasterizerDescription.CullMode = CullMode.None
            rasterizerDescription.FillMode = FillMode.Wireframe
            rasterizerDescription.IsFrontCounterclockwise = False
            _RasterizerModeWireframeCw = RasterizerState.FromDescription(dX11Device.D3D11Device, rasterizerDescription)

            rasterizerDescription.CullMode = CullMode.None
            rasterizerDescription.FillMode = FillMode.Wireframe
            rasterizerDescription.IsFrontCounterclockwise = True
            _RasterizerModeWireframeCcw = RasterizerState.FromDescription(dX11Device.D3D11Device, rasterizerDescription)

            rasterizerDescription.CullMode = CullMode.None
            rasterizerDescription.FillMode = FillMode.Solid
            rasterizerDescription.IsFrontCounterclockwise = False
            _RasterizerModeSolidCw = RasterizerState.FromDescription(dX11Device.D3D11Device, rasterizerDescription)

            rasterizerDescription.CullMode = CullMode.None
            rasterizerDescription.FillMode = FillMode.Solid
            rasterizerDescription.IsFrontCounterclockwise = True
            _RasterizerModeSolidCcw = RasterizerState.FromDescription(dX11Device.D3D11Device, rasterizerDescription)

            ' Assigning to the function name sets its return value.
            CreateRasterizerStates = True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.RasterizerStateCreationFailed
            Console.WriteLine("Scene.CreateRasterizerStates: Error: " & ex.ToString)
            CreateRasterizerStates = False
        End Try

    End Function

    ''' <summary>
    ''' Uses the same reuse-and-catch pattern as CreateRasterizerStates. The overlay state differs
    ''' from the enabled one only in LessEqual: with a stored depth of 0.5, a new fragment at 0.5
    ''' fails Less but passes LessEqual, so geometry can be drawn again over itself.
    ''' </summary>
    Private Function CreateDepthStencilStates(ByVal dX11Device As DX11Device) As Boolean

        Dim depthStencilDescription As DepthStencilStateDescription = New DepthStencilStateDescription()
        Try
            ' DepthEnable = true, StencilEnable = false, DepthWriteMask = All, DepthFunc = Less
            depthStencilDescription.IsDepthEnabled = True ' Z-test on
            depthStencilDescription.IsStencilEnabled = False
            depthStencilDescription.DepthWriteMask = DepthWriteMask.All
            depthStencilDescription.DepthComparison = Comparison.Less
            _OutputMergerZTestEnabled = DepthStencilState.FromDescription(dX11Device.D3D11Device, depthStencilDescription)

            depthStencilDescription.IsDepthEnabled = False ' Z-test off
            depthStencilDescription.IsStencilEnabled = False
            depthStencilDescription.DepthWriteMask = DepthWriteMask.All
            depthStencilDescription.DepthComparison = Comparison.Less
            _OutputMergerZTestDisabled = DepthStencilState.FromDescription(dX11Device.D3D11Device, depthStencilDescription)

            depthStencilDescription.IsDepthEnabled = True ' Z-test partial
            depthStencilDescription.IsStencilEnabled = False
            depthStencilDescription.DepthWriteMask = DepthWriteMask.All
            depthStencilDescription.DepthComparison = Comparison.LessEqual
            _OutputMergerZTestOverlay = DepthStencilState.FromDescription(dX11Device.D3D11Device, depthStencilDescription)

            CreateDepthStencilStates = True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.DepthStateCreationFailed
            Console.WriteLine("Scene.CreateDepthStencilStates: Error: " & ex.ToString)
            CreateDepthStencilStates = False
        End Try

    End Function


    ''' <summary>
    ''' Binds the depth view with the single render target and sets the matching viewport; it is
    ''' called after construction and after every resize.
    ''' </summary>
    Private Sub ApplyRenderTargetAndViewPort()

        _D3D11Context.OutputMerger.SetTargets(_DepthTarget.BufferDSV, _Direct3DTarget.D3D11RenderTarget)
        _D3D11Context.Rasterizer.SetViewports(_Direct3DTarget.D3D11ViewPort)

    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Clears colour to _ClearColor and clears the depth target; the bound targets and pipeline
    ''' states are left as they are.
    ''' </summary>
    Public Sub Clear()

        _Direct3DTarget.Clear(_D3D11Context, _ClearColor)
        _DepthTarget.Clear()

    End Sub

    ''' <summary>
    ''' Resets the per-frame pipeline state: depth test on, solid fill with winding chosen by
    ''' handedness, the per-frame buffer updated with the camera's ViewProjection, negated Direction
    ''' and Position, and ViewProjection copied to the per-object buffer. _ObjToWorld is cleared, so
    ''' objects drawn before any SetTransformation are given False.
    ''' </summary>
    Public Sub Begin()

        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestEnabled

        If RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCcw
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCw
        End If

        _PerFrame.Update(_Camera.ViewProjection, -_Camera.Direction, _Camera.Position)
        _PerObject.ViewProjection = _Camera.ViewProjection

        _ObjToWorld = false

    End Sub

    ''' <summary>
    ''' Both overloads only forward to the per-material buffer; which shader reads it depends on the
    ''' later SetShader call.
    ''' </summary>
    Public Sub SetMaterial(material As Material9Type.Material9)

        _PerMaterial.Update(material)

    End Sub

    Public Sub SetMaterial(matColor As Drawing.Color)

        _PerMaterial.Update(matColor)

    End Sub

    ''' <summary>
    ''' Reads _ObjToWorld at call time, so SetTransformation or TransformationOff must come before
    ''' this for each object. Any preset not listed falls back to the plain-colour wrapper and then
    ''' clears the pixel shader slot, so that path runs with no pixel shader bound.
    ''' </summary>
    Public Sub SetShader(layout as VertexLayoutType.VertexLayout, preset As ShaderPresetType.ShaderPreset)
        Select Case preset
            Case ShaderPresetType.ShaderPreset.PlainColor
                _PlainColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPresetType.ShaderPreset.PlainVertexColor
                _PlainVertexColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPresetType.ShaderPreset.DiffuseColor
                _DiffuseColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPresetType.ShaderPreset.DiffuseVertexColor
                _DiffuseVertexColorShader.Apply(layout, _ObjToWorld)

            Case ShaderPresetType.ShaderPreset.MaxVertexColor
                _DiffuseMaxVertexColorShader.Apply(layout, _ObjToWorld)

            Case Else
                _PlainColorShader.Apply(layout, _ObjToWorld)
                _D3D11Context.PixelShader.Set(Nothing)
        End Select

    End Sub

    ''' <summary>
    ''' The flag stays True for every later object until Begin or TransformationOff, so objects that
    ''' need no world matrix must turn it off.
    ''' </summary>
    Public Sub SetTransformation(toWorld As Matrix)

        _PerObject.Update(toWorld)
        _ObjToWorld = True

    End Sub

    ''' <summary>
    ''' Only the flag is cleared; the per-object buffer keeps the last world matrix.
    ''' </summary>
    Public Sub TransformationOff()
        _ObjToWorld = false
    End Sub

    Public Sub Present()
        _DeviceSwapChain.Present()
    End Sub

    ''' <summary>
    ''' Fill mode changes keep the handedness rule from Begin; the next Begin switches back to
    ''' solid.
    ''' </summary>
    Public Sub ModeSolid()
        If RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCcw
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeSolidCw
        End If
    End Sub

    Public Sub ModeWireframe()
        If RightHanded Then
            _D3D11Context.Rasterizer.State = _RasterizerModeWireframeCcw
        Else
            _D3D11Context.Rasterizer.State = _RasterizerModeWireframeCw
        End If
    End Sub

    ''' <summary>
    ''' These three switches last until the next Begin, which selects the enabled state again.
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

    ' Offset the camera
    Public Sub PanByMouseMove(startPos As Drawing.Point, endPos As Drawing.Point, startTarget As Vector3, startProjection As Matrix)
        ' The drag's starting target and projection are passed with both points, so the offset is
        ' measured from where the drag began and does not build up across mouse events.
        _Camera.PanByMouseMove(startPos, endPos, startTarget, startProjection)
    End Sub

    ' Rotate the camera around the target
    Public Sub RotateByMouseMove(positionDelta As Drawing.Point, speed As Single)
        _Camera.RotateByMouseMove(positionDelta, speed)
    End Sub

    ' Zoom into the scene
    Public Sub ZoomByMouseWheel(wheelDelta As Single, speed As Single)
        _Camera.ZoomByMouseWheel(wheelDelta, speed)
    End Sub

    ''' <summary>
    ''' Each preset sets absolute camera angles from one of two tables chosen by handedness; a
    ''' preset missing from the table leaves the camera unchanged. For example, Top gives (0, 0, 0)
    ''' when right-handed and (180, -90, 0) when left-handed.
    ''' </summary>
    Public Sub SetView(preset As ViewPresetType.ViewPreset)
        If _Camera.RightHanded = True Then
            Select Case preset
                Case ViewPresetType.ViewPreset.Top
                    _Camera.SetAbsolute(0, 0, 0) ' Camera looks top down
                Case ViewPresetType.ViewPreset.Bottom
                    _Camera.SetAbsolute(0, 180, 0) ' Camera looks bottom up
                Case ViewPresetType.ViewPreset.South
                    _Camera.SetAbsolute(0, 90, 0)
                Case ViewPresetType.ViewPreset.North
                    _Camera.SetAbsolute(0, -90, 180)
                Case ViewPresetType.ViewPreset.West
                    _Camera.SetAbsolute(90, 0, 90)
                Case ViewPresetType.ViewPreset.East
                    _Camera.SetAbsolute(-90, 0, -90)
                Case ViewPresetType.ViewPreset.IsoTopSE
                    _Camera.SetAbsolute(45, 35, 60)
                Case ViewPresetType.ViewPreset.IsoTopSW
                    _Camera.SetAbsolute(-45, 35, -60)
                Case ViewPresetType.ViewPreset.IsoTopNW
                    _Camera.SetAbsolute(-45, -35, -120)
                Case ViewPresetType.ViewPreset.IsoTopNE
                    _Camera.SetAbsolute(45, -35, 120)
                Case ViewPresetType.ViewPreset.IsoBottomSE
                    _Camera.SetAbsolute(-45, 145, 120)
                Case ViewPresetType.ViewPreset.IsoBottomSW
                    _Camera.SetAbsolute(45, 145, -120)
                Case ViewPresetType.ViewPreset.IsoBottomNW
                    _Camera.SetAbsolute(45, -145, -60)
                Case ViewPresetType.ViewPreset.IsoBottomNE
                    _Camera.SetAbsolute(-45, -145, 60)
            End Select
        Else

            Select Case preset
                Case ViewPresetType.ViewPreset.Top
                    _Camera.SetAbsolute(180, -90, 0)
                Case ViewPresetType.ViewPreset.Bottom
                    _Camera.SetAbsolute(0, 90, 0)
                Case ViewPresetType.ViewPreset.South
                    _Camera.SetAbsolute(180, 0, 0)
                Case ViewPresetType.ViewPreset.North
                    _Camera.SetAbsolute(0, 0, 0)
                Case ViewPresetType.ViewPreset.West
                    _Camera.SetAbsolute(90, 0, 0)
                Case ViewPresetType.ViewPreset.East
                    _Camera.SetAbsolute(-90, 0, 0)
                Case ViewPresetType.ViewPreset.IsoTopSE
                    _Camera.SetAbsolute(135, -35, 0)
                Case ViewPresetType.ViewPreset.IsoTopSW
                    _Camera.SetAbsolute(-135, -35, 0)
                Case ViewPresetType.ViewPreset.IsoTopNW
                    _Camera.SetAbsolute(-45, -35, 0)
                Case ViewPresetType.ViewPreset.IsoTopNE
                    _Camera.SetAbsolute(45, -35, 0)
                Case ViewPresetType.ViewPreset.IsoBottomSE
                    _Camera.SetAbsolute(135, 35, 0)
                Case ViewPresetType.ViewPreset.IsoBottomSW
                    _Camera.SetAbsolute(-135, 35, 0)
                Case ViewPresetType.ViewPreset.IsoBottomNW
                    _Camera.SetAbsolute(-45, 35, 0)
                Case ViewPresetType.ViewPreset.IsoBottomNE
                    _Camera.SetAbsolute(45, 35, 0)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Left and Down, like ZoomIn, pass the value negated, so PanLeft(2) calls PanLeftRight(-2)
    ''' while PanRight(2) passes 2.
    ''' </summary>
    Public Sub PanLeft(value As Single)
        _Camera.PanLeftRight(-value)
    End Sub

    Public Sub PanRight(value As Single)
        _Camera.PanLeftRight(value)
    End Sub

    Public Sub PanUp(value As Single)
        _Camera.PanUpDown(value)
    End Sub

    Public Sub PanDown(value As Single)
        _Camera.PanUpDown(-value)
    End Sub

    ''' <summary>
    ''' ZoomIn(3) calls ZoomInOut(-3); ZoomOut passes the value unchanged.
    ''' </summary>
    Public Sub ZoomIn(value As Single)
        _Camera.ZoomInOut(-value)
    End Sub

    Public Sub ZoomOut(value As Single)
        _Camera.ZoomInOut(value)
    End Sub

    ''' <summary>
    ''' Forwards the integer position to the camera, which builds the ray from its current state.
    ''' </summary>
    Public Function GetCameraRay(posX As Integer, posY As Integer) As Ray
        Return _Camera.GetRay(posX, posY)
    End Function

#End Region

End Class
