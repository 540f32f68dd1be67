' Wraps a Direct3D 11 device into a renderable scene tied to a Windows Forms control. The
' constructor builds, in order, the swap chain, the render target, the depth buffer, three
' constant buffers, a first-person camera, a sky sphere, fixed rasterizer and depth states, shader
' wrappers and a texture manager. It stops at the first failing step and records the code in
' LastError. A frame runs Clear and Begin3D, then material, texture, transformation and shader
' calls before drawing, then End3D to draw the sky last, and finally Present. The shared
' _ObjToWorld flag links SetTransformation, TransformationOff and Begin3D to SetShader, which
' reads it when binding, so a transformation must be set before the shader is chosen.
Imports System.Windows.Forms
Imports System.Drawing
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI
Imports SlimDX.D3DCompiler

''' <summary>
''' Represents a <see cref="DX11Device"/> based 3D Scene Class
''' </summary>
''' <remarks></remarks>
Public Class Scene3
    Inherits IsDisposable

#Region "Local Variables"

    ''' <summary>
    ''' The wrapper passed to the constructor; kept for OnResize, LoadCubeMap and for unhooking its
    ''' Disposing event in Dispose.
    ''' </summary>
    Private _DX11Device As DX11Device
    Private _D3D11Device As SlimDX.Direct3D11.Device
    ''' <summary>
    ''' Immediate context of the device; every state, target and resource binding in this class goes
    ''' through it, so bindings persist until something else overwrites them.
    ''' </summary>
    Private _D3D11Context As SlimDX.Direct3D11.DeviceContext
    Private _DeviceSwapChain As DeviceSwapChain
    Private _Direct3DTarget As Direct3DTarget
    Private _DepthStencil As DepthStencilTarget

    ''' <summary>
    ''' Constant-buffer wrappers, each created and applied once in the constructor; Begin3D fills
    ''' the per-frame one, SetTransformation and End3D the per-object one, SetMaterial the
    ''' per-material one.
    ''' </summary>
    Private _PerFrame As PerFrameBuffer
    Private _PerObject As PerObjectBuffer
    Private _PerMaterial As PerMaterialBuffer
    Private _Camera As FpvCamera
    Private _SkySphere As EnvironmentSphere
    ''' <summary>
    ''' End3D draws the sky only when this is True and a cube map has been loaded, so EnableSky
    ''' alone has no visible effect without CubeMap.
    ''' </summary>
    Private _SkyEnabled As Boolean = False
    ''' <summary>
    ''' Name of the last cube map file that loaded without error; a later failed load leaves it
    ''' unchanged.
    ''' </summary>
    Private _CubeMapFile As String
    Private _CubeMapSRV As SlimDX.Direct3D11.ShaderResourceView

    Private _ShaderManagement As ShaderManagement
    Private _VertexLayout As VertexLayoutType.VertexLayout
    ''' <summary>
    ''' Set by SetTransformation, cleared by TransformationOff and Begin3D, and read only when
    ''' SetShader passes it to a shader wrapper's Apply.
    ''' </summary>
    Private _ObjToWorld As Boolean = False

    Private _PlainColorShader As PlainColorShaderWrapper
    Private _PlainVertexColorShader As PlainVertexColorShaderWrapper
    Private _DiffuseColorShader As DiffuseColorShaderWrapper
    Private _DiffuseTextureShader As DiffuseTextureShaderWrapper
    Private _EnvironmentSphereShader As EnvironmentSphereShaderWrapper

    Private _TextureManagement As TextureManagement

    ''' <summary>
    ''' Both rasterizer states disable culling and differ only in fill mode.
    ''' </summary>
    Private _RasterizerModeWireframe As SlimDX.Direct3D11.RasterizerState
    Private _RasterizerModeSolid As SlimDX.Direct3D11.RasterizerState

    ''' <summary>
    ''' Depth states: normal testing with Less, no testing at all, and LessEqual for the sky drawn
    ''' in End3D.
    ''' </summary>
    Private _OutputMergerZTestEnabled As SlimDX.Direct3D11.DepthStencilState
    Private _OutputMergerZTestDisabled As SlimDX.Direct3D11.DepthStencilState
    Private _OutputMergerZTestOverlay As SlimDX.Direct3D11.DepthStencilState

    Private _ClearColor As SlimDX.Color4
    ''' <summary>
    ''' Holds the most recent failure code; it stays OK only if every constructor step succeeded,
    ''' and CreateRasterizerStates or CreateDepthStencilStates can set it without stopping
    ''' construction.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Gets or sets the clear color.
    ''' </summary>
    Public Property ClearColor As Color
        Get
            ' Color4 channels are 0..1 floats scaled to 0..255 and rounded by the implicit
            ' Single-to-Integer conversion, e.g. Red 0.5 gives 127.5, rounded to 128; alpha is not
            ' carried, so the returned color is always opaque.
            Return Color.FromArgb(_ClearColor.Red * 255, _ClearColor.Green * 255, _ClearColor.Blue * 255)
        End Get
        Set(value As Color)
            ' The Color is converted to Color4 and used by the next call to Clear.
            _ClearColor = value
        End Set
    End Property

    Public Property LightColor As Color
        Get
            ' Same 0..1 to 0..255 scaling as ClearColor, read back from the per-frame buffer
            ' wrapper.
            Return Color.FromArgb(_PerFrame.LightColor.Red * 255, _PerFrame.LightColor.Green * 255, _PerFrame.LightColor.Blue * 255)
        End Get
        Set(value As Color)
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

    Public Property CubeMap As String
        Get
            Return _CubeMapFile
        End Get
        Set(value As String)
            ' Delegates to LoadCubeMap and drops its Boolean result, so a failed load shows only
            ' in the console output and in the getter still returning the previous file name.
            LoadCubeMap(value)
        End Set
    End Property

    Public Property EnableSky As Boolean
        Get
            Return _SkyEnabled
        End Get
        Set(value As Boolean)
            _SkyEnabled = value
        End Set
    End Property

    Public Property Position As Vector3
        Get
            ' Camera-backed members need the constructor to have reached the camera step; after an
            ' earlier failure _Camera is Nothing and they throw NullReferenceException.
            Return _Camera.Position
        End Get
        Set(value As Vector3)
            _Camera.Position = value
        End Set
    End Property

    Public Property PitchAngle As Single
        Get
            ' The camera stores radians and the property exposes degrees, e.g. a stored 1.5708
            ' reads back as about 90.
            Return _Camera.PitchAngle * 180 / CSng(System.Math.PI)
        End Get
        Set(value As Single)
            ' Degrees to radians: 90 becomes 90 / 180 * π ≈ 1.5708.
            _Camera.PitchAngle = value / 180 * CSng(System.Math.PI)
        End Set
    End Property

    Public Property YawAngle As Single
        Get
            Return _Camera.YawAngle * 180 / CSng(System.Math.PI)
        End Get
        Set(value As Single)
            _Camera.YawAngle = value / 180 * CSng(System.Math.PI)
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

    Public ReadOnly Property ViewProjection As Matrix
        Get
            ' The same matrix that Begin3D copies into the per-frame and per-object buffers.
            Return _Camera.ViewProjection
        End Get
    End Property

    ''' <summary>
    ''' Gets the TextureManager.
    ''' </summary>
    Public ReadOnly Property TextureManager As TextureManagement
        Get
            Return _TextureManagement
        End Get
    End Property

    ''' <summary>
    ''' Callers should check this after construction, since a constructor cannot return a result and
    ''' this one stops at the first failing step.
    ''' </summary>
    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Creates a New instance of Scene.
    ''' </summary>
    ''' <param name="dX11Device"></param>
    ''' <param name="c"></param>
    ''' <param name="verbose"></param>
    Sub New(ByVal dX11Device As DX11Device, c As Control, Optional verbose As Boolean = False)
        ' Without a device nothing is created and every later field stays Nothing, so only
        ' LastError and Dispose are usable.
        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            System.Console.WriteLine("Scene.New: Invalid device.")
            Return
        End If
        _DX11Device = dX11Device
        _D3D11Device = dX11Device.D3D11Device
        _D3D11Context = dX11Device.D3D11Device.ImmediateContext

        ' Order matters: the render target needs the swap chain, the depth buffer is sized from
        ' the render target's viewport, and the camera from the render target's size. Each step
        ' checks LastError <> 0 and returns early, leaving the remaining fields Nothing.
        Me._DeviceSwapChain = New DeviceSwapChain(dX11Device, DeviceSwapChain.DefaultDescription(c))
        If _DeviceSwapChain.LastError <> 0 Then
            _LastError = _DeviceSwapChain.LastError
            System.Console.WriteLine("Scene.New: Failed to create the SwapChain.")
            Return
        Else
            System.Console.WriteLine("Scene.New: SwapChain created.")
        End If

        ' Sized from the control's current client area; later sizes arrive through OnResize.
        Me._Direct3DTarget = New Direct3DTarget(dX11Device, _DeviceSwapChain.DXGISwapChain, c.ClientSize.Width, c.ClientSize.Height)
        If _Direct3DTarget.LastError <> 0 Then
            _LastError = _Direct3DTarget.LastError
            Return
        Else
            System.Console.WriteLine("Scene.New: RenderTargetView created.")
            System.Console.WriteLine("Scene.New: ViewPort created.")
            System.Console.WriteLine("Scene.New: TargetView:  w " + _Direct3DTarget.Width.ToString + " h " + _Direct3DTarget.Height.ToString)
        End If

        Me._DepthStencil = New DepthStencilTarget(dX11Device, DepthStencilTarget.DefaultDescription(_Direct3DTarget.D3D11ViewPort))
        If _DepthStencil.LastError <> 0 Then
            _LastError = _DepthStencil.LastError
            System.Console.WriteLine("Scene.New: Failed to create the DepthStencil.")
            Return
        Else
            System.Console.WriteLine("Scene.New: DepthStencil created.")
            System.Console.WriteLine("Scene.New: DepthStencil: w " + _DepthStencil.Width.ToString + " h " + _DepthStencil.Height.ToString)
        End If

        Me._PerFrame = New PerFrameBuffer(dX11Device)
        If _PerFrame.LastError <> 0 Then
            _LastError = _PerFrame.LastError
            System.Console.WriteLine("Scene.New: Failed to create the PerFrame buffer.")
            Return
        Else
            System.Console.WriteLine("Scene.New: PerFrame buffer created.")
        End If

        ' Each constant buffer is applied once right after creation; an Apply failure is reported
        ' through the same LastError as a creation failure.
        Me._PerFrame.Apply()
        If _PerFrame.LastError <> 0 Then
            _LastError = _PerFrame.LastError
            System.Console.WriteLine("Scene.New: Failed to apply the PerFrame buffer.")
            Return
        Else
            System.Console.WriteLine("Scene.New: PerFrame buffer applied.")
        End If

        Me._PerObject = New PerObjectBuffer(dX11Device)
        If _PerObject.LastError <> 0 Then
            _LastError = _PerObject.LastError
            System.Console.WriteLine("Scene.New: Failed to create the PerObject buffer.")
            Return
        Else
            System.Console.WriteLine("Scene.New: PerObject buffer created.")
        End If

        Me._PerObject.Apply()
        If _PerObject.LastError <> 0 Then
            _LastError = _PerObject.LastError
            System.Console.WriteLine("Scene.New: Failed to apply the PerObject buffer.")
            Return
        Else
            System.Console.WriteLine("Scene.New: PerObject buffer applied.")
        End If

        Me._PerMaterial = New PerMaterialBuffer(dX11Device)
        If _PerMaterial.LastError <> 0 Then
            _LastError = _PerMaterial.LastError
            System.Console.WriteLine("Scene.New: Failed to create the PerMaterial buffer.")
            Return
        Else
            System.Console.WriteLine("Scene.New: PerMaterial buffer created.")
        End If

        Me._PerMaterial.Apply()
        If _PerMaterial.LastError <> 0 Then
            _LastError = _PerMaterial.LastError
            System.Console.WriteLine("Scene.New: Failed to apply the PerMaterial buffer.")
            Return
        Else
            System.Console.WriteLine("Scene.New: PerMaterial buffer applied.")
        End If

        ' The camera is created without an error check, unlike the surrounding steps.
        Me._Camera = New FpvCamera(_Direct3DTarget.Width, _Direct3DTarget.Height, 1, 5000)
        System.Console.WriteLine("Scene.New: Camera created.")

        Me._SkySphere = New EnvironmentSphere(dX11Device, 64, 5000)
        If _SkySphere.LastError <> 0 Then
            _LastError = _SkySphere.LastError
            System.Console.WriteLine("Scene.New: Failed to create the sky object.")
            Return
        Else
            System.Console.WriteLine("Scene.New: Sky object created.")
        End If

        ' A failure here is logged and recorded in LastError by the function itself but does not
        ' stop construction, so the corresponding state fields may be Nothing.
        If CreateRasterizerStates() = False Then
            System.Console.WriteLine("Scene.New: Failed to create RasterizerState(s).")
        Else
            System.Console.WriteLine("Scene.New: RaterizerState(s) created.")
        End If

        If CreateDepthStencilStates() = False Then
            System.Console.WriteLine("Scene.New: Failed to create DepthStencilState(s).")
        Else
            System.Console.WriteLine("Scene.New: DepthStencilState(s) created.")
        End If

        ' Shader model 4.1 with no compile flags; all five wrappers share this one manager, which
        ' Dispose releases.
        Me._ShaderManagement = New ShaderManagement(dX11Device, ShaderFlags.None, ShaderManagement.ShaderModel.Model_4_1, verbose)

        Me._PlainColorShader = New PlainColorShaderWrapper(_ShaderManagement)
        Me._PlainVertexColorShader = New PlainVertexColorShaderWrapper(_ShaderManagement)
        Me._DiffuseColorShader = New DiffuseColorShaderWrapper(_ShaderManagement)
        Me._DiffuseTextureShader = New DiffuseTextureShaderWrapper(_ShaderManagement)
        Me._EnvironmentSphereShader = New EnvironmentSphereShaderWrapper(_ShaderManagement)

        Me._TextureManagement = New TextureManagement(dX11Device, verbose)

        ' Binds the depth buffer, render target and viewport once, so the scene can be drawn
        ' without a prior resize.
        ApplyRenderTargetAndViewPort()

        ' Disposing the device also disposes this scene; Dispose removes the handler again.
        AddHandler dX11Device.Disposing, AddressOf Me.Dispose

    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' To be invoked when the size of the output window changed.
    ''' </summary>
    ''' <param name="width"></param>
    ''' <param name="height"></param>
    Public Sub OnResize(width As Integer, height As Integer)
        ' Clamps to at least 1×1, e.g. a minimized window reporting 0×0 produces 1×1 targets
        ' instead of zero-sized ones.
        If width < 1 Then width = 1
        If height < 1 Then height = 1
        ' The old render target is released before the swap chain's OnResize runs, so nothing
        ' created from its back buffer is still held while the chain changes.
        If Me._Direct3DTarget IsNot Nothing Then Me._Direct3DTarget.Dispose()
        Me._DeviceSwapChain.OnResize()
        Me._Direct3DTarget = New Direct3DTarget(_DX11Device, _DeviceSwapChain.DXGISwapChain, width, height)
        ' The depth buffer and the camera both follow the new viewport, keeping the depth buffer
        ' the same size as the render target.
        Me._DepthStencil.OnResize(_Direct3DTarget.D3D11ViewPort)
        Me._Camera.OnResize(_Direct3DTarget.D3D11ViewPort)
        ' Rebinding is needed because the context still refers to the released render target and
        ' the old viewport.
        ApplyRenderTargetAndViewPort()
    End Sub

    ''' <summary>
    ''' Clears the output window.
    ''' </summary>
    Public Sub Clear()
        _Direct3DTarget.Clear(_D3D11Context, _ClearColor)
        _DepthStencil.Clear()
    End Sub

    ''' <summary>
    ''' Initiates 3D rendering.
    ''' </summary>
    Public Sub Begin3D()
        ' Resets to depth-tested solid rendering, undoing any ZTest or wireframe switch and the
        ' overlay state that the previous frame's End3D left bound.
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestEnabled
        _D3D11Context.Rasterizer.State = _RasterizerModeSolid

        ' Matrix and Vector3 are structures, so copies are passed here; moving the camera later in
        ' the frame changes the buffers only at the next Begin3D.
        Me._PerFrame.Update(_Camera.ViewProjection, -_Camera.Direction, _Camera.Position)
        Me._PerObject.ViewProjection = _Camera.ViewProjection

        ' Each frame starts untransformed; drawing in world coordinates needs SetTransformation
        ' before SetShader.
        Me._ObjToWorld = False
    End Sub

    ''' <summary>
    ''' Terminates 3D rendering.
    ''' </summary>
    Public Sub End3D()
        ' The sky needs both EnableSky and a loaded cube map.
        If _SkyEnabled And _CubeMapSRV IsNot Nothing Then
            Dim m As Matrix
            With _Camera.Position
                ' The world matrix moves the sphere with the camera, e.g. a camera at (10, 2, -5)
                ' gives a pure translation by (10, 2, -5), so the sky keeps the same offset from
                ' the viewer whatever the position.
                m = Matrix.Translation(.X, .Y, .Z)
                _PerObject.Update(m)
            End With

            ' LessEqual lets sky pixels pass where their depth equals the stored value, which Less
            ' would reject: a stored 1.0 and an incoming 1.0 pass here but fail with Less. These
            ' states and the per-object matrix stay set after End3D until Begin3D resets them.
            _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestOverlay
            _D3D11Context.Rasterizer.State = _RasterizerModeSolid
            ' The cube map goes to pixel-shader slot 0, replacing any resource bound to that slot.
            _D3D11Context.PixelShader.SetShaderResource(_CubeMapSRV, 0)
            _SkySphere.Apply()
            ' True is passed where SetShader passes _ObjToWorld, independent of the flag's current
            ' value.
            _EnvironmentSphereShader.Apply(_SkySphere.Layout, True)
            _SkySphere.Draw()
        End If
    End Sub

    ''' <summary>
    ''' Presents the rendered scene to the output window.
    ''' </summary>
    Public Sub Present()
        _DeviceSwapChain.Present()
    End Sub

    ''' <summary>
    ''' Sets a material using a Material structure.
    ''' </summary>
    ''' <param name="material"></param>
    Public Sub SetMaterial(ByVal material As Material9Type.Material9)
        _PerMaterial.Update(material)
    End Sub

    ''' <summary>
    ''' Sets a plain color as material.
    ''' </summary>
    ''' <param name="matColor"></param>
    Public Sub SetMaterial(ByVal matColor As Color)
        _PerMaterial.Update(matColor)
    End Sub

    ''' <summary>
    ''' Sets a shader using a ShaderPreset enumeration.
    ''' </summary>
    ''' <param name="layout"></param>
    ''' <param name="preset"></param>
    Public Sub SetShader(layout As VertexLayoutType.VertexLayout, preset As ShaderPresetType.ShaderPreset3)
        ' Reads _ObjToWorld at this moment, so SetTransformation or TransformationOff only affects
        ' shaders set after it.
        Select Case preset
            Case ShaderPresetType.ShaderPreset3.PlainColor
                _PlainColorShader.Apply(layout, _ObjToWorld)
            Case ShaderPresetType.ShaderPreset3.PlainVertexColor
                _PlainVertexColorShader.Apply(layout, _ObjToWorld)
            Case ShaderPresetType.ShaderPreset3.DiffuseColor
                _DiffuseColorShader.Apply(layout, _ObjToWorld)
            Case ShaderPresetType.ShaderPreset3.DiffuseTextured
                _DiffuseTextureShader.Apply(layout, _ObjToWorld)
            ' Any other preset value binds the plain-color wrapper and then removes the pixel
            ' shader, so only the vertex stage from that wrapper remains.
            Case Else
                _PlainColorShader.Apply(layout, _ObjToWorld)
                _D3D11Context.PixelShader.Set(Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Sets a texture.
    ''' </summary>
    ''' <param name="key"></param>
    ''' <remarks>Use this method before invoking all methods of Scene that draw (DrawLines, DrawTriangleList)</remarks>
    Public Sub SetTexture(key As String)
        _TextureManagement.Apply(key)
    End Sub

    ''' <summary>
    ''' Sets the current world-matrix to transform.
    ''' </summary>
    ''' <param name="toWorld"></param>
    ''' <remarks>Use this method to switch the translation of local coordinates to world coordinates on.</remarks>
    Public Sub SetTransformation(toWorld As Matrix)
        ' The matrix goes into the per-object buffer immediately, and the flag takes effect at the
        ' next SetShader.
        _PerObject.Update(toWorld)
        _ObjToWorld = True
    End Sub

    ''' <summary>
    ''' Sets the translation of local coordinates to world coordinates off.
    ''' </summary>
    ''' <remarks>Use this method to switch transformation temporary off.</remarks>
    Public Sub TransformationOff()
        ' The matrix already in the per-object buffer is kept, but shaders set afterwards receive
        ' False.
        _ObjToWorld = False
    End Sub

    ''' <summary>
    ''' Sets the RasterizerMode to Solid.
    ''' </summary>
    Public Sub ModeSolid()
        _D3D11Context.Rasterizer.State = _RasterizerModeSolid
    End Sub

    ''' <summary>
    ''' Sets the RasterizerMode to Wireframe.
    ''' </summary>
    Public Sub ModeWireframe()
        _D3D11Context.Rasterizer.State = _RasterizerModeWireframe
    End Sub

    ''' <summary>
    ''' Swicht ZTest off.
    ''' </summary>
    Public Sub ZTestDisabled()
        ' Uses the state built with IsDepthEnabled False; Begin3D restores depth testing on the
        ' next frame.
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestDisabled
    End Sub

    ''' <summary>
    ''' Swicht ZTest on.
    ''' </summary>
    Public Sub ZTestEnabled()
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestEnabled
    End Sub

    ''' <summary>
    ''' Swicht ZTest on with comparison operater LessEqual, for sky object (overlay).
    ''' </summary>
    Public Sub ZTestOverlay()
        _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestOverlay
    End Sub

    ''' <summary>
    ''' Rotates the view by X and Y changes.
    ''' </summary>
    ''' <param name="positionDelta"></param>
    ''' <param name="speed"></param>
    Public Sub RotateByMouseMove(positionDelta As Point, speed As Single)
        ' Horizontal movement yaws and vertical movement pitches, each scaled by speed and
        ' converted to radians; e.g. a delta of (10, -4) with speed 0.5 gives 5° ≈ 0.0873 rad of
        ' yaw and -2° ≈ -0.0349 rad of pitch.
        Dim ty As Single = positionDelta.X * speed / 180 * CSng(System.Math.PI)
        Dim tx As Single = positionDelta.Y * speed / 180 * CSng(System.Math.PI)
        _Camera.Yaw(ty)
        _Camera.Pitch(tx)
    End Sub

    ''' <summary>
    ''' Zooms the view using the value of a mouse wheel change.
    ''' </summary>
    ''' <param name="wheelDelta"></param>
    ''' <param name="speed"></param>
    Public Sub ZoomByMouseWheel(wheelDelta As Single, speed As Single)
        ' Unlike the angles, the zoom amount is not converted: wheelDelta × speed goes straight to
        ' the camera.
        _Camera.Zoom(wheelDelta * speed)
    End Sub

    ''' <summary>
    ''' Pan up/down. (in local coordinates, upward is local y-axis)
    ''' </summary>
    ''' <param name="delta"></param>
    Public Sub Lift(delta As Single)
        _Camera.Lift(delta)
    End Sub

    ''' <summary>
    ''' Pan left/right. (in local coordinates, right is local x-axis)
    ''' </summary>
    ''' <param name="delta"></param>
    Public Sub Strafe(delta As Single)
        ' amount to pan along local x-axis
        _Camera.Strafe(delta)
    End Sub

    ''' <summary>
    ''' Pan forward/backward. (in local coordinates, forward is local z-axis)
    ''' </summary>
    ''' <param name="delta"></param>
    Public Sub Walk(delta As Single)
        ' amount to pan along local z-axis
        _Camera.Walk(delta)
    End Sub

    ''' <summary>
    ''' Rotation in degree local x-axis
    ''' </summary>
    ''' <param name="delta"></param>
    Public Sub Pitch(delta As Single)
        ' Degrees in, radians out: 45 becomes ≈ 0.7854 rad.
        _Camera.Pitch(delta / 180 * CSng(System.Math.PI))
    End Sub

    ''' <summary>
    ''' Rotation in degree local y-axis
    ''' </summary>
    ''' <param name="delta"></param>
    Public Sub Yaw(delta As Single)
        _Camera.Yaw(delta / 180 * CSng(System.Math.PI))
    End Sub

    ''' <summary>
    ''' Sets the zoom value of the camera.
    ''' </summary>
    ''' <param name="value"></param>
    Public Sub SetZoom(value As Single)
        ' Writes the camera's zoom value directly instead of going through Zoom.
        _Camera.ZoomValue = value
    End Sub

    ''' <summary>
    ''' Zooms the camera by the given amount.
    ''' </summary>
    ''' <param name="delta"></param>
    Public Sub Zoom(delta As Single)
        _Camera.Zoom(delta)
    End Sub

#End Region

#Region "Internal Methods"
    Public Function GetCameraRay(PosX As Integer, PosY As Integer) As Ray
        ' Pixel coordinates are handed unchanged to the camera, which returns the ray.
        Return _Camera.GetRay(PosX, PosY)
    End Function
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Sets the render target and viewport.
    ''' </summary>
    Private Sub ApplyRenderTargetAndViewPort()
        ' Binds the depth view and render target together; called from the constructor and after
        ' every resize, because both views can be replaced.
        _D3D11Context.OutputMerger.SetTargets(_DepthStencil.BufferDSV, _Direct3DTarget.D3D11RenderTarget)
        _D3D11Context.Rasterizer.SetViewports(_Direct3DTarget.D3D11ViewPort)
    End Sub

    ''' <summary>
    ''' Creates the RasterizerStates.
    ''' </summary>
    ''' <returns></returns>
    Private Function CreateRasterizerStates() As Boolean
        ' One description is reused: the wireframe state is created first, then only FillMode
        ' changes for the solid state. Both keep CullMode.None, so back faces are drawn.
        Dim RSD As New SlimDX.Direct3D11.RasterizerStateDescription
        Try
            With RSD
                .CullMode = CullMode.None
                .FillMode = FillMode.Wireframe
                _RasterizerModeWireframe = SlimDX.Direct3D11.RasterizerState.FromDescription(_D3D11Device, RSD)
                .CullMode = CullMode.None
                .FillMode = FillMode.Solid
                _RasterizerModeSolid = SlimDX.Direct3D11.RasterizerState.FromDescription(_D3D11Device, RSD)
            End With
            Return True
        Catch ex As Exception
            ' If the second creation throws, the wireframe state already assigned is kept and
            ' later disposed, while the solid one stays Nothing.
            _LastError = EngineResultType.EngineResult.RasterizerStateCreationFailed
            Console.WriteLine("Scene.CreateRasterizerStates: Error: " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the DepthStencilStates.
    ''' </summary>
    ''' <returns></returns>
    Private Function CreateDepthStencilStates() As Boolean
        ' The same description is changed in place for three states; each block sets all four
        ' fields again, so no setting carries over from the block before.
        Dim DSSD As New DepthStencilStateDescription
        Try
            With DSSD
                .IsDepthEnabled = True
                .IsStencilEnabled = False
                .DepthWriteMask = DepthWriteMask.All
                .DepthComparison = Comparison.Less
                _OutputMergerZTestEnabled = DepthStencilState.FromDescription(_D3D11Device, DSSD)
                ' With depth testing off, Direct3D 11 also performs no depth writes, so the All
                ' mask in this block does not apply.
                .IsDepthEnabled = False
                .IsStencilEnabled = False
                .DepthWriteMask = DepthWriteMask.All
                .DepthComparison = Comparison.Less
                _OutputMergerZTestDisabled = DepthStencilState.FromDescription(_D3D11Device, DSSD)
                .IsDepthEnabled = True
                .IsStencilEnabled = False
                .DepthWriteMask = DepthWriteMask.All
                .DepthComparison = Comparison.LessEqual
                _OutputMergerZTestOverlay = DepthStencilState.FromDescription(_D3D11Device, DSSD)
            End With
            Return True
        Catch ex As Exception
            ' As with the rasterizer states, any states created before the exception remain
            ' assigned and are released in Dispose.
            _LastError = EngineResultType.EngineResult.DepthStateCreationFailed
            Console.WriteLine("Scene.CreateDepthStencilStates: Error: " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads the environment cube map for the sky box.
    ''' </summary>
    ''' <param name="cubeMap"></param>
    ''' <returns></returns>
    Private Function LoadCubeMap(cubeMap As String) As Boolean
        ' An empty string returns False without touching the current cube map, and so does
        ' Nothing, which VB compares equal to "".
        If cubeMap <> "" Then
            ' The previous view is released before loading, so if FromFile throws, no cube map
            ' remains and End3D skips the sky, while _CubeMapFile still names the earlier file.
            If _CubeMapSRV IsNot Nothing Then
                _CubeMapSRV.Dispose()
                _CubeMapSRV = Nothing
            End If
            Try
                ' The file name is recorded only after this load succeeds.
                _CubeMapSRV = ShaderResourceView.FromFile(_DX11Device.D3D11Device, cubeMap)
                _CubeMapFile = cubeMap
                Return True
            Catch ex As Exception
                Console.WriteLine("Scene.LoadCubeMap: Error: " & ex.ToString)
                Return False
            End Try
        End If
        Return False
    End Function

#End Region

#Region "Dispose"
    ''' <summary>
    ''' Releases all resources.
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Resources are released only while disposed is False, so a call from the device's
        ' Disposing event and one from the owner do not release anything twice.
        If Not Me.disposed Then
            If disposing Then
                ' Unhooking first keeps the device from calling back into a scene that is already
                ' disposed.
                If _DX11Device IsNot Nothing Then RemoveHandler _DX11Device.Disposing, AddressOf Me.Dispose
                If _TextureManagement IsNot Nothing Then _TextureManagement.Dispose()
                ' Objects are released roughly in reverse order of creation, with the render
                ' target and swap chain last; the IsNot Nothing checks cover a constructor that
                ' stopped early.
                If Me._OutputMergerZTestOverlay IsNot Nothing Then Me._OutputMergerZTestOverlay.Dispose()
                If Me._OutputMergerZTestDisabled IsNot Nothing Then Me._OutputMergerZTestDisabled.Dispose()
                If Me._OutputMergerZTestEnabled IsNot Nothing Then Me._OutputMergerZTestEnabled.Dispose()

                If Me._RasterizerModeWireframe IsNot Nothing Then Me._RasterizerModeWireframe.Dispose()
                If Me._RasterizerModeSolid IsNot Nothing Then Me._RasterizerModeSolid.Dispose()

                If _ShaderManagement IsNot Nothing Then _ShaderManagement.Dispose()

                If Me._CubeMapSRV IsNot Nothing Then Me._CubeMapSRV.Dispose()
                If Me._SkySphere IsNot Nothing Then Me._SkySphere.Dispose()
                If Me._PerMaterial IsNot Nothing Then Me._PerMaterial.Dispose()
                If Me._PerObject IsNot Nothing Then Me._PerObject.Dispose()
                If Me._PerFrame IsNot Nothing Then Me._PerFrame.Dispose()
                If Me._DepthStencil IsNot Nothing Then Me._DepthStencil.Dispose()
                If Me._Direct3DTarget IsNot Nothing Then Me._Direct3DTarget.Dispose()
                If Me._DeviceSwapChain IsNot Nothing Then Me._DeviceSwapChain.Dispose()

            End If
        End If
        ' The base implementation runs on every call, including when disposing is False.
        MyBase.Dispose(disposing)

    End Sub
#End Region

End Class
