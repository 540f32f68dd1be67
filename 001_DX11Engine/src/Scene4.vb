' Builds and drives a Direct3D 11 render pipeline for one WinForms control: a swap chain, a render
' target, a depth target, four constant buffers, a dome camera, rasterizer and depth-stencil
' states, six shader wrappers and a texture manager. The constructor creates these in a fixed
' chain and stops at the first failure, recording it in LastError, so a caller must check
' LastError before using the scene. A frame runs Clear, Begin3D, then per draw SetMaterial,
' SetTransformation, SetShader and SetTexture, then End3D and Present. The shared fields
' _ObjToWorld and _LightFlags are read by SetShader at call time, so SetTransformation and the
' light enables must be set before SetShader for a draw to use them.
Imports System.Drawing
Imports System.Windows.Forms
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.D3DCompiler

Public Class Scene4
  Inherits IsDisposable

#Region "Members"

  Private _DX11Device As DX11Device
  Private _D3D11Device As SlimDX.Direct3D11.Device
  Private _D3D11Context As SlimDX.Direct3D11.DeviceContext

  Private _DeviceSwapChain As DeviceSwapChain
  Private _Direct3DTarget As Direct3DTarget
  Private _DepthTarget As DepthTarget

  Private _PerFrame As PerFrameBuffer
  Private _PerObject As PerObjectBuffer
  Private _PerMaterial As PerMaterialBuffer
  Private _BasicLights As BasicLightsBuffer

  Private _Camera As DomeCamera

  Private _ShaderManagement As ShaderManagement
  Private _VertexLayout As VertexLayoutType.VertexLayout
  ''' <summary>
  ''' True only from SetTransformation until the next TransformationOff or Begin3D; every shader
  ''' wrapper receives it in SetShader.
  ''' </summary>
  Private _ObjToWorld As Boolean = False
  ''' <summary>
  ''' Bit mask of enabled directional lights: 1 = DirLight1, 2 = DirLight2, 4 = DirLight3. Starting
  ''' at 7 turns all three on, and only the BasicDiffuse and BasicPhong wrappers receive it.
  ''' </summary>
  Private _LightFlags As Integer = 7
  Private _PlainColorShader As PlainColorShaderWrapper
  Private _PlainVertexColorShader As PlainVertexColorShaderWrapper
  Private _DiffuseColorShader As DiffuseColorShaderWrapper
  Private _DiffuseTextureShader As DiffuseTextureShaderWrapper
  Private _BasicDiffuseShader As BasicDiffuseShaderWrapper
  Private _BasicPhongShader As BasicPhongShaderWrapper

  Private _TextureManagement As TextureManagement

  Private _RasterizerModeWireframe As RasterizerState
  Private _RasterizerModeSolid As RasterizerState

  Private _OutputMergerZTestEnabled As DepthStencilState
  Private _OutputMergerZTestDisabled As DepthStencilState
  Private _OutputMergerZTestOverlay As DepthStencilState

  Private _ClearColor As SlimDX.Color4

  ''' <summary>
  ''' After construction this holds the first failing step's result, or OK when the whole chain was
  ''' built; the state-creation helpers also write to it.
  ''' </summary>
  Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

#End Region

#Region "Properties"

  Public Property ClearColor As Color
    Get
      ' Scales the 0..1 channels to 0..255 with CInt, which rounds half to even, so 0.5 gives
      ' 127.5 and then 128. This three-argument FromArgb always returns alpha 255, so any alpha
      ' that was set is not read back.
      Return Color.FromArgb(CInt(_ClearColor.Red * 255),
                            CInt(_ClearColor.Green * 255),
                            CInt(_ClearColor.Blue * 255))
    End Get
    Set(value As Color)
      _ClearColor = CType(value, SlimDX.Color4)
    End Set
  End Property

  Public Property LightColor As Color
    Get
      Return Color.FromArgb(CInt(_PerFrame.LightColor.Red * 255),
                            CInt(_PerFrame.LightColor.Green * 255),
                            CInt(_PerFrame.LightColor.Blue * 255))
    End Get
    Set(value As Color)
      ' Only the field on _PerFrame is changed and no Update is called here, unlike the DirLight
      ' setters; within this class the next call on that buffer is the _PerFrame.Update in
      ' Begin3D.
      _PerFrame.LightColor = CType(value, SlimDX.Color4)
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

  Public Property DirLight1 As LightSource.DirectionalLight
    Get
      Return _BasicLights.DirLight1
    End Get
    Set(value As LightSource.DirectionalLight)
      _BasicLights.DirLight1 = value
      ' Update runs right after each assignment, so a light change is pushed to the buffer without
      ' waiting for Begin3D.
      _BasicLights.Update()
    End Set
  End Property

  Public Property DirLight2 As LightSource.DirectionalLight
    Get
      Return _BasicLights.DirLight2
    End Get
    Set(value As LightSource.DirectionalLight)
      _BasicLights.DirLight2 = value
      _BasicLights.Update()
    End Set
  End Property

  Public Property DirLight3 As LightSource.DirectionalLight
    Get
      Return _BasicLights.DirLight3
    End Get
    Set(value As LightSource.DirectionalLight)
      _BasicLights.DirLight3 = value
      _BasicLights.Update()
    End Set
  End Property

  Public Property DirLight1Enable As Boolean
    Get
      ' Tests bit 1 of the mask; DirLight2Enable and DirLight3Enable do the same with bits 2 and
      ' 4.
      Return (_LightFlags And 1) <> 0
    End Get
    Set(value As Boolean)
      If value = True Then
        _LightFlags = _LightFlags Or 1
      Else
        ' Subtracts only when the bit is set, so clearing an already cleared light leaves the mask
        ' unchanged: 7 becomes 6, and disabling light 1 again keeps 6.
        If (_LightFlags And 1) <> 0 Then _LightFlags = _LightFlags - 1
      End If
    End Set
  End Property

  Public Property DirLight2Enable As Boolean
    Get
      Return (_LightFlags And 2) <> 0
    End Get
    Set(value As Boolean)
      If value = True Then
        _LightFlags = _LightFlags Or 2
      Else
        If (_LightFlags And 2) <> 0 Then _LightFlags = _LightFlags - 2
      End If
    End Set
  End Property

  Public Property DirLight3Enable As Boolean
    Get
      Return (_LightFlags And 4) <> 0
    End Get
    Set(value As Boolean)
      If value = True Then
        _LightFlags = _LightFlags Or 4
      Else
        If (_LightFlags And 4) <> 0 Then _LightFlags = _LightFlags - 4
      End If
    End Set
  End Property

  Public Property Target As SlimDX.Vector3
    Get
      Return _Camera.Target
    End Get
    Set(value As SlimDX.Vector3)
      ' Y is forced to 0, so the camera target always stays on the ground plane; (3, 5, 2) is
      ' stored as (3, 0, 2).
      _Camera.Target = New Vector3(value.X, 0, value.Z)
    End Set
  End Property

  Public Property DomeRadius As Single
    Get
      Return _Camera.ZoomValue
    End Get
    Set(value As Single)
      _Camera.ZoomValue = value
    End Set
  End Property

  ''' <summary>
  ''' Elevation angle in degress
  ''' </summary>
  ''' <value>The elevation angle in degress.</value>
  ''' <returns>The elevation angle in degress.</returns>
  Public Property ElevationAngle As Single
    Get
      ' The camera stores radians and this property exposes degrees: pi/4 reads back as 45, and
      ' setting 90 stores pi/2.
      Return _Camera.ElevationAngle * 180.0F / CSng(Math.PI)
    End Get
    Set(value As Single)
      _Camera.ElevationAngle = value / 180.0F * CSng(Math.PI)
    End Set
  End Property

  ''' <summary>
  ''' Rotation angle in degress
  ''' </summary>
  ''' <value>The rotation angle in degress.</value>
  ''' <returns>The rotation angle in degress.</returns>
  Public Property RotationAngle As Single
    Get
      Return _Camera.RotationAngle * 180.0F / CSng(Math.PI)
    End Get
    Set(value As Single)
      _Camera.RotationAngle = value / 180.0F * CSng(Math.PI)
    End Set
  End Property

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

  Public ReadOnly Property TextureManager As TextureManagement
    Get
      Return _TextureManagement
    End Get
  End Property

  Public ReadOnly Property LastError As EngineResultType.EngineResult
    Get
      Return _LastError
    End Get
  End Property

#End Region

#Region "Construction, Disposing"

  ''' <summary>
  ''' Sets up the Scene.
  ''' Don't forget to dispose when finished using.
  ''' </summary>
  ''' <param name="dX11Device">An initialized DX11Device instance.</param>
  ''' <param name="c">A Control.</param>
  Public Sub New(ByVal dX11Device As DX11Device, ByVal c As Control, Optional ByVal verbose As Boolean = False)
    ' Each step runs only if the one before it succeeded, so after a failure the later fields stay
    ' Nothing. Any member that uses them, such as Clear or OnResize, needs LastError to be OK.
    MyBase.New()
    _LastError = EngineResultType.EngineResult.OK

    If dX11Device Is Nothing Then
      _LastError = EngineResultType.EngineResult.InvalidDevice
      Console.WriteLine("Scene.New: Invalid device.")
    Else

      _DX11Device = dX11Device
      _D3D11Device = dX11Device.D3D11Device
      _D3D11Context = dX11Device.D3D11Device.ImmediateContext

      _DeviceSwapChain = New DeviceSwapChain(dX11Device, DeviceSwapChain.DefaultDescription(c))
      If _DeviceSwapChain.LastError <> EngineResultType.EngineResult.OK Then
        _LastError = _DeviceSwapChain.LastError
        Console.WriteLine("Scene.New: Failed to create the SwapChain.")
      Else
        Console.WriteLine("Scene.New: SwapChain created.")

        ' The render target is sized from the control's client area and bound to the swap chain
        ' just created.
        _Direct3DTarget = New Direct3DTarget(dX11Device, _DeviceSwapChain.DXGISwapChain, c.ClientSize.Width, c.ClientSize.Height)
        If _Direct3DTarget.LastError <> EngineResultType.EngineResult.OK Then
          _LastError = _Direct3DTarget.LastError
        Else
          Console.WriteLine("Scene.New: RenderTargetView created.")
          Console.WriteLine("Scene.New: ViewPort created.")
          Console.WriteLine("Scene.New: TargetView:  w " & _Direct3DTarget.Width.ToString & " h " & _Direct3DTarget.Height.ToString)

          ' The depth target is described from the render target's viewport, so both surfaces have
          ' the same size.
          _DepthTarget = New DepthTarget(dX11Device, DepthTarget.DefaultDescription(_Direct3DTarget.D3D11ViewPort))
          If _DepthTarget.LastError <> EngineResultType.EngineResult.OK Then
            _LastError = _DepthTarget.LastError
            Console.WriteLine("Scene.New: Failed to create the DepthTarget.")
          Else
            Console.WriteLine("Scene.New: DepthTarget created.")
            Console.WriteLine("Scene.New: DepthTarget: w " & _DepthTarget.Width.ToString & " h " & _DepthTarget.Height.ToString)

            _PerFrame = New PerFrameBuffer(dX11Device)
            If _PerFrame.LastError <> EngineResultType.EngineResult.OK Then
              _LastError = _PerFrame.LastError
              Console.WriteLine("Scene.New: Failed to create the PerFrame buffer.")
            Else
              Console.WriteLine("Scene.New: PerFrame buffer created.")
              ' Apply is checked separately from creation, and a failure here also ends the chain;
              ' the other three buffers follow the same create-then-apply pattern.
              _PerFrame.Apply()
              If _PerFrame.LastError <> EngineResultType.EngineResult.OK Then
                _LastError = _PerFrame.LastError
                Console.WriteLine("Scene.New: Failed to apply the PerFrame buffer.")
              Else
                Console.WriteLine("Scene.New: PerFrame buffer applied.")

                _PerObject = New PerObjectBuffer(dX11Device)
                If _PerObject.LastError <> EngineResultType.EngineResult.OK Then
                  _LastError = _PerObject.LastError
                  Console.WriteLine("Scene.New: Failed to create the PerObject buffer.")
                Else
                  Console.WriteLine("Scene.New: PerObject buffer created.")
                  _PerObject.Apply()
                  If _PerObject.LastError <> EngineResultType.EngineResult.OK Then
                    _LastError = _PerObject.LastError
                    Console.WriteLine("Scene.New: Failed to apply the PerObject buffer.")
                  Else
                    Console.WriteLine("Scene.New: PerObject buffer applied.")

                    _PerMaterial = New PerMaterialBuffer(dX11Device)
                    If _PerMaterial.LastError <> EngineResultType.EngineResult.OK Then
                      _LastError = _PerMaterial.LastError
                      Console.WriteLine("Scene.New: Failed to create the PerMaterial buffer.")
                    Else
                      Console.WriteLine("Scene.New: PerMaterial buffer created.")
                      _PerMaterial.Apply()
                      If _PerMaterial.LastError <> EngineResultType.EngineResult.OK Then
                        _LastError = _PerMaterial.LastError
                        Console.WriteLine("Scene.New: Failed to apply the PerMaterial buffer.")
                      Else
                        Console.WriteLine("Scene.New: PerMaterial buffer applied.")

                        _BasicLights = New BasicLightsBuffer(dX11Device)
                        If _BasicLights.LastError <> EngineResultType.EngineResult.OK Then
                          _LastError = _BasicLights.LastError
                          Console.WriteLine("Scene.New: Failed to create the BasicLights buffer.")
                        Else
                          Console.WriteLine("Scene.New: BasicLights buffer created.")
                          _BasicLights.Apply()
                          If _BasicLights.LastError <> EngineResultType.EngineResult.OK Then
                            _LastError = _BasicLights.LastError
                            Console.WriteLine("Scene.New: Failed to apply the BasicLights buffer.")
                          Else
                            Console.WriteLine("Scene.New: BasicLights buffer applied.")

                            ' The camera's aspect comes from the render target's width and height;
                            ' OnResize later updates it from the new viewport.
                            _Camera = New DomeCamera(_Direct3DTarget.Width, _Direct3DTarget.Height, 1.0F, 1000.0F)
                            Console.WriteLine("Scene.New: Camera created.")

                            ' CreateRasterizerStates and CreateDepthStencilStates write _LastError
                            ' themselves, so these branches only log.
                            If Not CreateRasterizerStates() Then
                              Console.WriteLine("Scene.New: Failed to create RasterizerState(s).")
                            Else
                              Console.WriteLine("Scene.New: RaterizerState(s) created.")
                              If Not CreateDepthStencilStates() Then
                                Console.WriteLine("Scene.New: Failed to create DepthStencilState(s).")
                              Else
                                Console.WriteLine("Scene.New: DepthStencilState(s) created.")

                                ' All six wrappers share this one ShaderManagement. The flags are
                                ' zero and the shader model is 4.1.
                                _ShaderManagement = New ShaderManagement(dX11Device, CType(0, ShaderFlags), ShaderManagement.ShaderModel.Model_4_1, verbose)
                                _PlainColorShader = New PlainColorShaderWrapper(_ShaderManagement)
                                _PlainVertexColorShader = New PlainVertexColorShaderWrapper(_ShaderManagement)
                                _DiffuseColorShader = New DiffuseColorShaderWrapper(_ShaderManagement)
                                _DiffuseTextureShader = New DiffuseTextureShaderWrapper(_ShaderManagement)
                                _BasicDiffuseShader = New BasicDiffuseShaderWrapper(_ShaderManagement)
                                _BasicPhongShader = New BasicPhongShaderWrapper(_ShaderManagement)

                                _TextureManagement = New TextureManagement(dX11Device, verbose)

                                ' The targets and viewport are bound once here; OnResize binds
                                ' them again after it replaces the render target.
                                ApplyRenderTargetAndViewPort()

                                ' The handler is added only when the whole chain succeeded, so the
                                ' scene is disposed along with its device. Dispose removes the
                                ' handler again.
                                AddHandler dX11Device.Disposing, AddressOf Me.Dispose

                              End If
                            End If
                          End If
                        End If
                      End If
                    End If
                  End If
                End If
              End If
            End If
          End If
        End If
      End If
    End If
  End Sub

#End Region

#Region "Public Subs"

  Public Sub OnResize(ByVal width As Integer, ByVal height As Integer)

    ' Sizes are clamped to at least 1, so a minimized window's 0 x 0 client area still produces a
    ' valid target.
    If width < 1 Then width = 1
    If height < 1 Then height = 1

    ' The old render target is disposed before the swap chain's OnResize, and the new one is
    ' created after it on the swap chain's buffers.
    If _Direct3DTarget IsNot Nothing Then _Direct3DTarget.Dispose()
    _DeviceSwapChain.OnResize()
    _Direct3DTarget = New Direct3DTarget(_DX11Device, _DeviceSwapChain.DXGISwapChain, width, height)
    ' The depth target and the camera follow the new viewport, so depth size and aspect match the
    ' new render target.
    _DepthTarget.OnResize(_Direct3DTarget.D3D11ViewPort)
    _Camera.OnResize(_Direct3DTarget.D3D11ViewPort)
    ' The bound views must be set again because the render target was replaced.
    ApplyRenderTargetAndViewPort()
  End Sub

  Public Sub Clear()
    ' The color target is cleared with _ClearColor and then the depth buffer is cleared, so both
    ' surfaces start fresh each frame.
    _Direct3DTarget.Clear(_D3D11Context, _ClearColor)
    _DepthTarget.Clear()
  End Sub

  ''' <summary>
  ''' Resets depth testing to enabled and fill to solid each frame, so a ZTestDisabled or
  ''' ModeWireframe call from the previous frame does not carry over.
  ''' </summary>
  Public Sub Begin3D()
    'Set render parameters
    _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestEnabled
    _D3D11Context.Rasterizer.State = _RasterizerModeSolid
    'Update the frame buffer
    _PerFrame.Update(_Camera.ViewProjection, -_Camera.Direction, _Camera.Position)
    _PerObject.ViewProjection = _Camera.ViewProjection
    ' Objects drawn before any SetTransformation in this frame go to the shaders without the world
    ' transform.
    _ObjToWorld = False
  End Sub

  ''' <summary>
  ''' Does nothing; it only keeps the Begin3D/End3D pairing for callers.
  ''' </summary>
  Public Sub End3D()
  End Sub

  Public Sub Present()
    _DeviceSwapChain.Present()
  End Sub

  ''' <summary>
  ''' Both overloads write to the per-material buffer, one from a full material and one from a
  ''' single color.
  ''' </summary>
  Public Sub SetMaterial(ByVal material As Material9Type.Material9)
    _PerMaterial.Update(material)
  End Sub

  Public Sub SetMaterial(ByVal matColor As Color)
    _PerMaterial.Update(matColor)
  End Sub

  ''' <summary>
  ''' The shader reads _ObjToWorld at this moment, so any SetTransformation or TransformationOff
  ''' meant for a draw must come before this call.
  ''' </summary>
  Public Sub SetShader(layout As VertexLayoutType.VertexLayout, preset As ShaderPresetType.ShaderPreset4)
    Select Case preset
      Case ShaderPresetType.ShaderPreset4.PlainColor
        _PlainColorShader.Apply(layout, _ObjToWorld)
      Case ShaderPresetType.ShaderPreset4.PlainVertexColor
        _PlainVertexColorShader.Apply(layout, _ObjToWorld)
      Case ShaderPresetType.ShaderPreset4.DiffuseColor
        _DiffuseColorShader.Apply(layout, _ObjToWorld)
      Case ShaderPresetType.ShaderPreset4.DiffuseTextured
        _DiffuseTextureShader.Apply(layout, _ObjToWorld)
      Case ShaderPresetType.ShaderPreset4.BasicDiffuse
        _BasicDiffuseShader.Apply(layout, _ObjToWorld, _LightFlags)
      Case ShaderPresetType.ShaderPreset4.BasicPhong
        _BasicPhongShader.Apply(layout, _ObjToWorld, _LightFlags)
      Case Else
        _PlainColorShader.Apply(layout, _ObjToWorld)
        ' An unknown preset falls back to the plain color shader and then unbinds the pixel
        ' shader, so that draw runs with no pixel shader bound.
        _D3D11Context.PixelShader.Set(CType(Nothing, PixelShader))
    End Select
  End Sub

  Public Sub SetTexture(key As String)
    ' The key is handed to the texture manager, which binds the matching texture.
    _TextureManagement.Apply(key)
  End Sub

  Public Sub SetTransformation(ByVal toWorld As SlimDX.Matrix)
    ' Writes the world matrix to the per-object buffer and sets the flag; it takes effect at the
    ' next SetShader.
    _PerObject.Update(toWorld)
    _ObjToWorld = True
  End Sub

  Public Sub TransformationOff()
    ' Only clears the flag; the per-object buffer keeps the last matrix.
    _ObjToWorld = False
  End Sub

  Public Sub ModeSolid()
    ' ModeSolid, ModeWireframe and the three ZTest methods only switch among the state objects
    ' built in the constructor.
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

  Public Sub ZTestOverlay()
    ' The overlay state uses LessEqual, so a fragment at exactly the stored depth still passes,
    ' which lets geometry be redrawn over itself.
    _D3D11Context.OutputMerger.DepthStencilState = _OutputMergerZTestOverlay
  End Sub

  Public Sub RotateByMouseMove(positionDelta As Drawing.Point, speed As Single)
    ' The pixel delta times speed is taken as degrees and turned into radians: X = 10 with speed
    ' 0.5 gives 5 degrees, about 0.0873 radians. X drives rotation and Y drives elevation.
    Dim dA As Single = positionDelta.X * speed / 180.0F * CSng(Math.PI)
    Dim dE As Single = positionDelta.Y * speed / 180.0F * CSng(Math.PI)
    _Camera.Rotate(dA)
    _Camera.Elevate(dE)
  End Sub

  Public Sub ZoomByMouseWheel(wheelDelta As Single, speed As Single)
    ' The wheel delta times speed goes to the camera unchanged; ZoomIn and ZoomOut pass the same
    ' kind of value with opposite signs.
    _Camera.Zoom(wheelDelta * speed)
  End Sub

  Public Sub Elevate(delta As Single)
    ' Elevate and Rotate take degrees and convert them, while Strafe and Walk pass their delta
    ' through unchanged.
    _Camera.Elevate(delta / 180.0F * CSng(Math.PI))
  End Sub

  Public Sub Rotate(delta As Single)
    _Camera.Rotate(delta / 180.0F * CSng(Math.PI))
  End Sub

  Public Sub Strafe(delta As Single)
    _Camera.Strafe(delta)
  End Sub

  Public Sub Walk(delta As Single)
    _Camera.Walk(delta)
  End Sub

  Public Sub ZoomIn(ByVal value As Single)
    ' ZoomIn negates its value, so ZoomIn(2) equals Zoom(-2) and ZoomOut(2) equals Zoom(2).
    _Camera.Zoom(-value)
  End Sub

  Public Sub ZoomOut(ByVal value As Single)
    _Camera.Zoom(value)
  End Sub

#End Region

#Region "Private Methods"

  Private Sub ApplyRenderTargetAndViewPort()

    ' Binds the depth-stencil view together with the render target view, then the viewport from
    ' the same render target.
    _D3D11Context.OutputMerger.SetTargets(_DepthTarget.BufferDSV, _Direct3DTarget.D3D11RenderTarget)
    _D3D11Context.Rasterizer.SetViewports(_Direct3DTarget.D3D11ViewPort)

  End Sub

  Private Function CreateRasterizerStates() As Boolean
    ' One description is reused for both states. Both turn off culling and keep clockwise front
    ' faces, and differ only in fill mode.
    Dim descRast As RasterizerStateDescription = New RasterizerStateDescription
    Try
      With descRast
        .CullMode = CullMode.None
        .FillMode = FillMode.Wireframe
        .IsFrontCounterclockwise = False
      End With
      _RasterizerModeWireframe = RasterizerState.FromDescription(_D3D11Device, descRast)

      With descRast
        .CullMode = CullMode.None
        .FillMode = FillMode.Solid
        .IsFrontCounterclockwise = False
      End With
      _RasterizerModeSolid = RasterizerState.FromDescription(_D3D11Device, descRast)

      CreateRasterizerStates = True
    Catch ex As Exception
      ' If the second creation throws, the wireframe state is already assigned and Dispose still
      ' releases it.
      _LastError = EngineResultType.EngineResult.RasterizerStateCreationFailed
      Console.WriteLine("Scene.CreateRasterizerStates: Error: " & ex.ToString)
      CreateRasterizerStates = False
    End Try
  End Function

  Private Function CreateDepthStencilStates() As Boolean
    ' Builds three states from one reused description: normal depth testing with Less and depth
    ' writes, depth testing off, and the overlay variant with LessEqual.
    Dim descDS As DepthStencilStateDescription = New DepthStencilStateDescription
    'RenderTarget.OutputMerger: DepthStencilState
    Try
      With descDS
        .IsDepthEnabled = True
        .IsStencilEnabled = False
        .DepthWriteMask = DepthWriteMask.All
        .DepthComparison = Comparison.Less
      End With
      _OutputMergerZTestEnabled = DepthStencilState.FromDescription(_D3D11Device, descDS)

      With descDS
        .IsDepthEnabled = False
        .IsStencilEnabled = False
        .DepthWriteMask = DepthWriteMask.All
        .DepthComparison = Comparison.Less
      End With
      _OutputMergerZTestDisabled = DepthStencilState.FromDescription(_D3D11Device, descDS)

      With descDS
        .IsDepthEnabled = True
        .IsStencilEnabled = False
        .DepthWriteMask = DepthWriteMask.All
        .DepthComparison = Comparison.LessEqual
      End With
      _OutputMergerZTestOverlay = DepthStencilState.FromDescription(_D3D11Device, descDS)
      CreateDepthStencilStates = True
    Catch ex As Exception
      _LastError = EngineResultType.EngineResult.DepthStateCreationFailed
      Console.WriteLine("Scene.CreateDepthStencilStates: Error: " & ex.ToString)
      CreateDepthStencilStates = False
    End Try
  End Function

#End Region

#Region "IDisposing Interface"

  ''' <summary>
  ''' Runs once, guarded by the base's disposed flag. Every field is checked for Nothing because
  ''' construction may have stopped early, and resources are released roughly in reverse order of
  ''' creation.
  ''' </summary>
  Protected Overrides Sub Dispose(disposing As Boolean)
    If disposed = False Then
      If disposing Then
        If _TextureManagement IsNot Nothing Then _TextureManagement.Dispose()
        If _OutputMergerZTestOverlay IsNot Nothing Then _OutputMergerZTestOverlay.Dispose()
        If _OutputMergerZTestDisabled IsNot Nothing Then _OutputMergerZTestDisabled.Dispose()
        If _OutputMergerZTestEnabled IsNot Nothing Then _OutputMergerZTestEnabled.Dispose()

        If _RasterizerModeWireframe IsNot Nothing Then _RasterizerModeWireframe.Dispose()
        If _RasterizerModeSolid IsNot Nothing Then _RasterizerModeSolid.Dispose()

        If _ShaderManagement IsNot Nothing Then _ShaderManagement.Dispose()

        If _BasicLights IsNot Nothing Then _BasicLights.Dispose()
        If _PerMaterial IsNot Nothing Then _PerMaterial.Dispose()
        If _PerObject IsNot Nothing Then _PerObject.Dispose()
        If _PerFrame IsNot Nothing Then _PerFrame.Dispose()

        If _DepthTarget IsNot Nothing Then _DepthTarget.Dispose()
        If _Direct3DTarget IsNot Nothing Then _Direct3DTarget.Dispose()

        If _DeviceSwapChain IsNot Nothing Then _DeviceSwapChain.Dispose()

        ' Removing the handler stops the device's Disposing event from calling back into this
        ' disposed scene.
        If _DX11Device IsNot Nothing Then RemoveHandler _DX11Device.Disposing, AddressOf Me.Dispose

      End If
    End If
    ' The base Dispose is always called, even when this instance was already disposed.
    MyBase.Dispose(disposing)
  End Sub

#End Region

End Class
