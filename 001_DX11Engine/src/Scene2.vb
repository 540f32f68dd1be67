' Builds a Direct3D 11 render scene on top of an existing device: a swap chain, color and depth
' targets, three constant-buffer objects, a dome camera, rasterizer and depth-stencil states, four
' shader wrappers and a texture manager. The constructor creates these in dependency order and
' returns at the first failure, leaving the cause in LastError, so a caller must check LastError
' before using the instance. A frame runs through Clear and Begin3D, then per-object
' SetTransformation, SetShader, SetMaterial and SetTexture calls, then Present. The shared
' _ObjToWorld flag links SetTransformation to SetShader. Camera angles are exposed in degrees and
' converted to radians for DomeCamera.
Option Explicit On
Option Strict On

Imports SlimDX
Imports SlimDX.Direct3D11
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class Scene2

    Inherits IsDisposable

    Private _DX11Device As DX11Device
    Private _D3D11Device As Device
    Private _D3D11Context As DeviceContext
    Private _DeviceSwapChain As DeviceSwapChain
    Private _Direct3DTarget As Direct3DTarget
    Private _DepthTarget As DepthTarget

    Private _PerFrame As PerFrameBuffer
    Private _PerObject As PerObjectBuffer
    Private _PerMaterial As PerMaterialBuffer
    Private _Camera As DomeCamera
    Private _ShaderManagement As ShaderManagement
    Private _VertexLayout As VertexLayoutType.VertexLayout
    ''' <summary>
    ''' Set by SetTransformation and cleared by Begin3D and TransformationOff. Only the value it
    ''' holds when SetShader runs is passed to a wrapper's Apply, so for a given object
    ''' SetTransformation must come before SetShader.
    ''' </summary>
    Private _ObjToWorld As Boolean = False
    Private _PlainColorShader As PlainColorShaderWrapper
    Private _PlainVertexColorShader As PlainVertexColorShaderWrapper
    Private _DiffuseColorShader As DiffuseColorShaderWrapper
    Private _DiffuseTextureShader As DiffuseTextureShaderWrapper
    Private _TextureManagement As TextureManagement
    Private _RasterizerModeWireframe As RasterizerState
    Private _RasterizerModeSolid As RasterizerState
    Private _OutputMergerZTestEnabled As DepthStencilState
    Private _OutputMergerZTestDisabled As DepthStencilState
    Private _OutputMergerZTestOverlay As DepthStencilState
    ''' <summary>
    ''' Held as a Color4 with channels in the 0..1 range. The ClearColor getter scales the channels
    ''' back to 0..255 and does not return alpha.
    ''' </summary>
    Private _ClearColor As Color4
    ''' <summary>
    ''' Starts as OK. The constructor and the two state-creation helpers overwrite it with the code
    ''' of the first failure.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK


    ' Behaviour


    Public Property ClearColor As Drawing.Color
        Get
            ' Each channel is scaled by 255 and rounded by CInt, which uses banker's rounding: red
            ' 0.5 gives 127.5, which becomes 128. FromArgb with three arguments yields an opaque
            ' color, so any stored alpha is lost on the way out.
            Return System.Drawing.Color.FromArgb(CInt(_ClearColor.Red * 255),
                                                 CInt(_ClearColor.Green * 255),
                                                 CInt(_ClearColor.Blue * 255))
        End Get
        Set(value As Drawing.Color)
            _ClearColor = value
        End Set
    End Property

    Public Property LightColor As Drawing.Color
        Get
            ' Uses the same 0..1 to 0..255 scaling as ClearColor, read from the light color held
            ' by the per-frame buffer object.
            Return System.Drawing.Color.FromArgb(CInt(_PerFrame.LightColor.Red * 255),
                                                 CInt(_PerFrame.LightColor.Green * 255),
                                                 CInt(_PerFrame.LightColor.Blue * 255))
        End Get
        Set(value As Drawing.Color)
            _PerFrame.LightColor = value
        End Set
    End Property

    Public Property AmbientIntensity As Single
        Get
            Return _PerFrame.AmbientIntensity
        End Get
        Set(value As Single)
            _PerFrame.AmbientIntensity = value
        End Set
    End Property


    ' Camera


    Public Property Target As SlimDX.Vector3
        Get
            Return _Camera.Target
        End Get
        Set(value As SlimDX.Vector3)
            ' The Y component is forced to 0, so the orbit target always lies on the ground plane:
            ' a value of (3, 7, 5) is stored as (3, 0, 5).
            _Camera.Target = New SlimDX.Vector3(value.X, 0, value.Z)
        End Set
    End Property

    Public Property DomeRadius As Single
        Get
            ' The dome radius is the camera's zoom value itself, with no unit conversion.
            Return _Camera.ZoomValue
        End Get
        Set(value As Single)
            _Camera.ZoomValue = value
        End Set
    End Property

    Public Property ElevationAngle As Single
        Get
            ' The camera stores radians and this property reports degrees: an elevation of π/4
            ' reads as 45.
            Return _Camera.ElevationAngle * 180.0F / CSng(Math.PI)
        End Get
        Set(value As Single)
            ' Degrees are converted to radians before they are stored: 90 becomes π/2, about
            ' 1.5708.
            _Camera.ElevationAngle = value / 180.0F * CSng(Math.PI)
        End Set
    End Property

    Public Property RotationAngle As Single
        Get
            Return _Camera.RotationAngle * 180.0F / CSng(Math.PI)
        End Get
        Set(value As Single)
            _Camera.RotationAngle = value / 180.0F * CSng(Math.PI)
        End Set
    End Property

    ''' <summary>
    ''' View, Projection and ViewProjection pass the camera's matrices straight through without
    ''' copying or recomputing them.
    ''' </summary>
    Public ReadOnly Property View As SlimDX.Matrix
        Get
            Return _Camera.View
        End Get
    End Property

    Public ReadOnly Property Projection As SlimDX.Matrix
        Get
            Return _Camera.Projection
        End Get
    End Property

    Public ReadOnly Property ViewProjection As SlimDX.Matrix
        Get
            Return _Camera.ViewProjection
        End Get
    End Property


    ' TextureManger


    Public ReadOnly Property TextureManager As TextureManagement
        Get
            Return _TextureManagement
        End Get
    End Property


    ' Error


    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

    ''' <summary>
    ''' If any step fails, every field after that step stays Nothing. Dispose tolerates this through
    ''' its null checks, but the frame and camera methods assume that construction completed.
    ''' </summary>
    Public Sub New(ByVal dX11Device As DX11Device,
                   ByVal c As Control,
                   Optional ByVal verbose As Boolean = False)
        ' With no device, nothing at all is created, including the Disposing handler.
        If (dX11Device Is Nothing) Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("Scene.New: Invalid device.")
            Return
        End If
        _DX11Device = dX11Device
        _D3D11Device = dX11Device.D3D11Device
        _D3D11Context = dX11Device.D3D11Device.ImmediateContext
        ' The control c supplies the swap chain description, and its ClientSize later sizes the
        ' render target, so c must not be Nothing.
        _DeviceSwapChain = New DeviceSwapChain(dX11Device, DeviceSwapChain.DefaultDescription(c))
        If Not (_DeviceSwapChain.LastError = EngineResultType.EngineResult.OK) Then
            _LastError = _DeviceSwapChain.LastError
            Console.WriteLine("Scene.New: Failed to create the SwapChain.")
            Return
        End If
        Console.WriteLine("Scene.New: SwapChain created.")
        _Direct3DTarget = New Direct3DTarget(dX11Device, _DeviceSwapChain.DXGISwapChain, c.ClientSize.Width, c.ClientSize.Height)
        ' This step records the error but, unlike the other steps, writes no console message.
        If (Not _Direct3DTarget.LastError = EngineResultType.EngineResult.OK) Then
            _LastError = _Direct3DTarget.LastError
            Return
        End If
        Console.WriteLine("Scene.New: RenderTargetView created.")
        Console.WriteLine("Scene.New: ViewPort created.")
        Console.WriteLine("Scene.New: TargetView:  w " & _Direct3DTarget.Width.ToString &
                                                   " h " & _Direct3DTarget.Height.ToString)
        ' The depth buffer description is derived from the render target's viewport, so the depth
        ' buffer and the color target share the same size.
        _DepthTarget = New DepthTarget(dX11Device, DepthTarget.DefaultDescription(_Direct3DTarget.D3D11ViewPort))
        If Not (_DepthTarget.LastError = EngineResultType.EngineResult.OK) Then
            _LastError = _DepthTarget.LastError
            Console.WriteLine("Scene.New: Failed to create the DepthTarget.")
            Return
        End If
        Console.WriteLine("Scene.New: DepthTarget created.")
        Console.WriteLine("Scene.New: DepthTarget: w " & _DepthTarget.Width.ToString &
                                                   " h " & _DepthTarget.Height.ToString)
        _PerFrame = New PerFrameBuffer(dX11Device)
        If Not (_PerFrame.LastError = EngineResultType.EngineResult.OK) Then
            _LastError = _PerFrame.LastError
            Console.WriteLine("Scene.New: Failed to create the PerFrame buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerFrame buffer created.")
        ' Each buffer is first created and then applied, and the two failures are reported
        ' separately. Both paths copy the buffer's own LastError into this scene's LastError.
        _PerFrame.Apply()
        If Not (_PerFrame.LastError = EngineResultType.EngineResult.OK) Then
            _LastError = _PerFrame.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerFrame buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerFrame buffer applied.")
        _PerObject = New PerObjectBuffer(dX11Device)
        If Not (_PerObject.LastError = EngineResultType.EngineResult.OK) Then
            _LastError = _PerObject.LastError
            Console.WriteLine("Scene.New: Failed to create the PerObject buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerObject buffer created.")
        _PerObject.Apply()
        If Not (_PerObject.LastError = EngineResultType.EngineResult.OK) Then
            _LastError = _PerObject.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerObject buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerObject buffer applied.")
        _PerMaterial = New PerMaterialBuffer(dX11Device)
        If Not (_PerMaterial.LastError = EngineResultType.EngineResult.OK) Then
            _LastError = _PerMaterial.LastError
            Console.WriteLine("Scene.New: Failed to create the PerMaterial buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerMaterial buffer created.")
        _PerMaterial.Apply()
        If Not (_PerMaterial.LastError = EngineResultType.EngineResult.OK) Then
            _LastError = _PerMaterial.LastError
            Console.WriteLine("Scene.New: Failed to apply the PerMaterial buffer.")
            Return
        End If
        Console.WriteLine("Scene.New: PerMaterial buffer applied.")

        ' The camera is created after the render target so it can take the target's final width
        ' and height. The values 1 and 1000 are passed as its last two arguments.
        _Camera = New DomeCamera(_Direct3DTarget.Width,
                                 _Direct3DTarget.Height,
                                 1.0F, 1000.0F)

        Console.WriteLine("Scene.New: Camera created.")
        ' CreateRasterizerStates and CreateDepthStencilStates set _LastError themselves on
        ' failure, so this method only writes a message and returns.
        If Not CreateRasterizerStates() Then
            Console.WriteLine("Scene.New: Failed to create RasterizerState(s).")
            Return
        End If
        Console.WriteLine("Scene.New: RaterizerState(s) created.")
        If Not CreateDepthStencilStates() Then
            Console.WriteLine("Scene.New: Failed to create DepthStencilState(s).")
            Return
        End If
        Console.WriteLine("Scene.New: DepthStencilState(s) created.")

        ' ShaderManagement
        _ShaderManagement = New ShaderManagement(dX11Device,
                                                 SlimDX.D3DCompiler.ShaderFlags.None,
                                                 ShaderManagement.ShaderModel.Model_4_1,
                                                 verbose)

        ' All four wrappers share the one ShaderManagement instance, and SetShader chooses among
        ' them by preset.
        _PlainColorShader = New PlainColorShaderWrapper(_ShaderManagement)
        _PlainVertexColorShader = New PlainVertexColorShaderWrapper(_ShaderManagement)
        _DiffuseColorShader = New DiffuseColorShaderWrapper(_ShaderManagement)
        _DiffuseTextureShader = New DiffuseTextureShaderWrapper(_ShaderManagement)

        ' TextureManagement
        _TextureManagement = New TextureManagement(dX11Device, verbose)

        ' The depth and color targets and the viewport are bound only once all objects exist.
        ' OnResize repeats this call because it recreates the targets.
        ApplyRenderTargetAndViewPort()
        ' This line is reached only when every earlier step succeeded. Dispose removes the handler
        ' again, so disposing the device tears this scene down with it.
        AddHandler dX11Device.Disposing, AddressOf Dispose

    End Sub


    ''' <summary>
    ''' A zero or negative size, such as the client size of a minimized window, is clamped to 1x1.
    ''' The old render target is disposed before the swap chain is resized, so nothing still
    ''' references the back buffer during the resize.
    ''' </summary>
    Public Sub OnResize(ByVal width As Integer, ByVal height As Integer)
        If (width < 1) Then width = 1
        If (height < 1) Then height = 1

        If Not _Direct3DTarget Is Nothing Then _Direct3DTarget.Dispose()

        _DeviceSwapChain.OnResize()

        ' The new target is sized from the arguments rather than from the control, and its
        ' LastError is not checked here.
        _Direct3DTarget = New Direct3DTarget(_DX11Device, _DeviceSwapChain.DXGISwapChain, width, height)

        ' The depth buffer and the camera both follow the new viewport, so the depth size and the
        ' aspect ratio track the new color target.
        _DepthTarget.OnResize(_Direct3DTarget.D3D11ViewPort)

        _Camera.OnResize(_Direct3DTarget.D3D11ViewPort)

        ApplyRenderTargetAndViewPort()

    End Sub

    ''' <summary>
    ''' Clears the color target with _ClearColor and then clears the depth buffer, normally once per
    ''' frame before Begin3D.
    ''' </summary>
    Public Sub Clear()
        _Direct3DTarget.Clear(_D3D11Context, _ClearColor)
        _DepthTarget.Clear()
    End Sub


    ''' <summary>
    ''' Resets the depth test to enabled and the fill mode to solid, so any mode left over from the
    ''' previous frame does not carry over.
    ''' </summary>
    Public Sub Begin3D()
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestEnabled
        _D3D11Context.Rasterizer.State = _RasterizerModeSolid

        ' Pushes the camera's view-projection, its negated direction and its position into the
        ' per-frame buffer object. The view-projection is also copied into the per-object buffer
        ' object.
        _PerFrame.Update(_Camera.ViewProjection, -_Camera.Direction, _Camera.Position)
        _PerObject.ViewProjection = _Camera.ViewProjection
        ' Objects drawn after Begin3D without a SetTransformation call are not given the previous
        ' frame's world-matrix flag.
        _ObjToWorld = False
    End Sub


    ''' <summary>
    ''' End3D is empty, so it has no effect whether or not it is called.
    ''' </summary>
    Public Sub End3D()
    End Sub

    Public Sub Present()
        _DeviceSwapChain.Present()
    End Sub

    ''' <summary>
    ''' Both overloads only update the per-material buffer object; the color overload accepts a
    ''' plain Drawing color.
    ''' </summary>
    Public Sub SetMaterial(ByVal material As Material9Type.Material9)
        _PerMaterial.Update(material)
    End Sub

    Public Sub SetMaterial(ByVal matColor As Color)
        _PerMaterial.Update(matColor)
    End Sub

    ''' <summary>
    ''' An unrecognised preset falls back to the plain-color wrapper and then sets the pixel shader
    ''' to Nothing. Draws that follow then run with no pixel shader bound.
    ''' </summary>
    Public Sub SetShader(ByVal layout As VertexLayoutType.VertexLayout, ByVal preset As ShaderPresetType.ShaderPreset2)
        Select Case preset
            Case ShaderPresetType.ShaderPreset2.PlainColor
                _PlainColorShader.Apply(layout, _ObjToWorld)
            Case ShaderPresetType.ShaderPreset2.PlainVertexColor
                _PlainVertexColorShader.Apply(layout, _ObjToWorld)
            Case ShaderPresetType.ShaderPreset2.DiffuseColor
                _DiffuseColorShader.Apply(layout, _ObjToWorld)
            Case ShaderPresetType.ShaderPreset2.DiffuseTextured
                _DiffuseTextureShader.Apply(layout, _ObjToWorld)
            Case Else
                _PlainColorShader.Apply(layout, _ObjToWorld)
                _D3D11Context.PixelShader.Set(Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' The key is handed to TextureManagement unchanged, so the behaviour for an unknown key
    ''' depends on TextureManagement.Apply.
    ''' </summary>
    Public Sub SetTexture(ByVal key As String)
        _TextureManagement.Apply(key)
    End Sub

    ''' <summary>
    ''' Stores the world matrix and raises the flag. The flag reaches the shaders only at the next
    ''' SetShader call.
    ''' </summary>
    Public Sub SetTransformation(ByVal toWorld As Matrix)
        _PerObject.Update(toWorld)
        _ObjToWorld = True
    End Sub
    ''' <summary>
    ''' Clears only the flag, and the matrix already stored in the per-object buffer is left as it
    ''' was.
    ''' </summary>
    Public Sub TransformationOff()
        _ObjToWorld = False
    End Sub

    Public Sub ModeSolid()
        _D3D11Context.Rasterizer.State = _RasterizerModeSolid
    End Sub

    Public Sub ModeWireframe()
        _D3D11Context.Rasterizer.State = _RasterizerModeWireframe
    End Sub

    Public Sub ZTestDisabled()
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestDisabled
    End Sub

    Public Sub ZTestEnabled()
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestEnabled
    End Sub

    ''' <summary>
    ''' The overlay state compares with LessEqual, so a pixel at exactly the stored depth still
    ''' passes: a depth of 0.5 against a stored 0.5 passes here but would fail under ZTestEnabled's
    ''' Less.
    ''' </summary>
    Public Sub ZTestOverlay()
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestOverlay
    End Sub


    ' Camera specific
    Public Sub RotateByMouseMove(ByVal positionDelta As Point, ByVal speed As Single)
        ' The mouse delta times speed is treated as degrees and converted to radians, with X
        ' driving rotation and Y driving elevation: X = 10 at speed 0.5 gives 5 degrees, about
        ' 0.0873 radians.
        Dim rotationDelta As Single = CSng(positionDelta.X) * speed / 180.0F * CSng(Math.PI)
        Dim elevationDelta As Single = CSng(positionDelta.Y) * speed / 180.0F * CSng(Math.PI)

        _Camera.Rotate(rotationDelta)
        _Camera.Elevate(elevationDelta)
    End Sub

    Public Sub ZoomByMouseWheel(ByVal wheelDelta As Single, ByVal speed As Single)
        ' The wheel delta is scaled but not converted: 120 at speed 0.01 zooms by 1.2.
        _Camera.Zoom(wheelDelta * speed)
    End Sub

    Public Sub Elevate(ByVal delta As Single)
        ' Elevate and Rotate take degrees and pass radians to the camera: 30 becomes about 0.5236.
        _Camera.Elevate(delta / 180.0F * CSng(Math.PI))
    End Sub

    Public Sub Rotate(ByVal delta As Single)
        _Camera.Rotate(delta / 180.0F * CSng(Math.PI))
    End Sub

    Public Sub Strafe(ByVal delta As Single)
        _Camera.Strafe(delta)
    End Sub

    Public Sub Walk(ByVal delta As Single)
        _Camera.Walk(delta)
    End Sub

    Public Sub ZoomIn(ByVal value As Single)
        ' ZoomIn and ZoomOut call the same camera Zoom method with opposite signs of the value.
        _Camera.Zoom(-value)
    End Sub

    Public Sub ZoomOut(ByVal value As Single)
        _Camera.Zoom(value)
    End Sub




    Private Sub ApplyRenderTargetAndViewPort()
        ' The depth-stencil view is bound together with the color view, so depth testing applies
        ' to the same target that is presented.
        _D3D11Context.OutputMerger.SetTargets(_DepthTarget.BufferDSV, _Direct3DTarget.D3D11RenderTarget)
        _D3D11Context.Rasterizer.SetViewports(_Direct3DTarget.D3D11ViewPort)
    End Sub


    ''' <summary>
    ''' One description is reused for both states, and culling is off in both, so back faces are
    ''' drawn. If an exception occurs, any state already created stays assigned, and Dispose
    ''' releases it later.
    ''' </summary>
    Private Function CreateRasterizerStates() As Boolean
        Dim rsd As RasterizerStateDescription = New RasterizerStateDescription()
        Try
            rsd.CullMode = CullMode.None
            rsd.FillMode = FillMode.Wireframe
            _RasterizerModeWireframe = RasterizerState.FromDescription(_D3D11Device, rsd)

            rsd.CullMode = CullMode.None
            rsd.FillMode = FillMode.Solid
            _RasterizerModeSolid = RasterizerState.FromDescription(_D3D11Device, rsd)

            Return True

        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.RasterizerStateCreationFailed
            Console.WriteLine("Scene.CreateRasterizerStates: Error: " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates three depth-stencil states from one reused description. When depth is disabled,
    ''' Direct3D neither tests nor writes depth, so the mask and comparison set for that state have
    ''' no effect.
    ''' </summary>
    Private Function CreateDepthStencilStates() As Boolean
        Dim dsd As DepthStencilStateDescription = New DepthStencilStateDescription()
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
            _OutputMergerZTestDisabled = DepthStencilState.FromDescription(_D3D11Device, dsd)

            dsd.IsDepthEnabled = True
            dsd.IsStencilEnabled = False
            dsd.DepthWriteMask = DepthWriteMask.All
            dsd.DepthComparison = Comparison.LessEqual
            _OutputMergerZTestOverlay = DepthStencilState.FromDescription(_D3D11Device, dsd)

            Return True

        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.DepthStateCreationFailed
            Console.WriteLine("Scene.CreateDepthStencilStates: Error: " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The device's Disposing handler is removed first so it cannot call back in during teardown.
    ''' Objects are then released roughly in reverse order of creation, with the swap chain last,
    ''' and the null checks let a partly constructed scene dispose without errors.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
        If disposing Then

            If Not (_DX11Device Is Nothing) Then RemoveHandler _DX11Device.Disposing, AddressOf Dispose

            If Not (_TextureManagement Is Nothing) Then _TextureManagement.Dispose()

            If Not (_OutputMergerZTestOverlay Is Nothing) Then _OutputMergerZTestOverlay.Dispose()
            If Not (_OutputMergerZTestDisabled Is Nothing) Then _OutputMergerZTestDisabled.Dispose()
            If Not (_OutputMergerZTestEnabled Is Nothing) Then _OutputMergerZTestEnabled.Dispose()

            If Not (_RasterizerModeWireframe Is Nothing) Then _RasterizerModeWireframe.Dispose()
            If Not (_RasterizerModeSolid Is Nothing) Then _RasterizerModeSolid.Dispose()


            'ShaderManagement(dispose)
            If Not (_ShaderManagement Is Nothing) Then _ShaderManagement.Dispose()

            'PerMaterial(dispose)
            If Not (_PerMaterial Is Nothing) Then _PerMaterial.Dispose()

            'PerObject(dispose)
            If Not (_PerObject Is Nothing) Then _PerObject.Dispose()

            'PerFrame(dispose)
            If Not (_PerFrame Is Nothing) Then _PerFrame.Dispose()

            'DepthTarget(dispose)
            If Not (_DepthTarget Is Nothing) Then _DepthTarget.Dispose()

            'Direct3DTarget(dispose)
            If Not (_Direct3DTarget Is Nothing) Then _Direct3DTarget.Dispose()

            'SwapChain(dispose)
            If Not (_DeviceSwapChain Is Nothing) Then _DeviceSwapChain.Dispose()


        End If ' of if disposing
        End If
        ' The base class Dispose is called even when this instance was already disposed.
        MyBase.Dispose(disposing)
    End Sub

End Class
