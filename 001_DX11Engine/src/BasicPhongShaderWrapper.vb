Imports SlimDX
Imports SlimDX.Direct3D11

''' <summary>
''' Same selection as the diffuse wrapper, with Phong pixel shaders. Per the field comments,
''' these vertex shaders also pass world positions on to the pixel stage.
''' </summary>
Public Class BasicPhongShaderWrapper
    'Member variables.
    Dim _D3D11Context As DeviceContext 'Direct3D 11 device context.
    Dim _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK 'Result of the last operation.

    'Input layouts.
    Dim _PN As InputLayout 'Pos, Normal.
    Dim _PNC As InputLayout 'Pos, Normal, Color.
    Dim _PNT As InputLayout 'Pos, Normal, Tex.
    Dim _PNCT As InputLayout 'Pos, Normal, Color, Tex.

    'Vertex shaders.
    Dim _VsPN_pHpWnW As VertexShader 'Pos, Normal.               Hull & world positions, normal affected. Local space.
    Dim _VsPNC_pHpWnW As VertexShader 'Pos, Normal, Color.       Hull & world positions, normal affected. Local space.
    Dim _VsPNT_pHpWnW As VertexShader 'Pos, Normal, Tex.         Hull & world positions, normal affected. Local space.
    Dim _VsPNCT_pHpWnW As VertexShader 'Pos, Normal, Color, Tex. Hull & world positions, normal affected. Local space.
    Dim _VswPN_pHpWnW As VertexShader 'Pos, Normal.               Hull & world positions, normal affected. World space.
    Dim _VswPNC_pHpWnW As VertexShader 'Pos, Normal, Color.       Hull & world positions, normal affected. World space.
    Dim _VswPNT_pHpWnW As VertexShader 'Pos, Normal, Tex.         Hull & world positions, normal affected. World space.
    Dim _VswPNCT_pHpWnW As VertexShader 'Pos, Normal, Color, Tex. Hull & world positions, normal affected. World space.

    'Pixel shaders.
    Dim _PsBasicPhong1 As PixelShader 'Basic Phong in pixel shader. Directional.
    Dim _PsBasicPhong2 As PixelShader 'Basic Phong in pixel shader. Point.
    Dim _PsBasicPhong3 As PixelShader 'Basic Phong in pixel shader. Spot.
    ''' <summary>
    ''' Combined shaders are named by the light types handled together; 123 handles all three.
    ''' </summary>
    Dim _PsBasicPhong12 As PixelShader
    Dim _PsBasicPhong13 As PixelShader
    Dim _PsBasicPhong23 As PixelShader
    Dim _PsBasicPhong123 As PixelShader

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

    ''' <summary>
    ''' With Nothing management nothing is loaded and no context is stored. The context-less
    ''' Apply then needs a context from the other overload first.
    ''' </summary>
    Public Sub New(management As ShaderManagement)
        'Check if the management object is valid. If invalid the shaders can not be retrieved.
        If management Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("BasicPhongShaderWrapper.New: Invalid management.")
            Exit Sub
        End If

        'Management is valid.
        _D3D11Context = management.D3D11Device.ImmediateContext

        'Attempt to retrieve vertex shaders and layouts from the manager.
        _VsPN_pHpWnW = management.GetVertexShaderByName("VsPN_pHpWnW")
        ' Input layouts are validated against the local-space shaders only and then shared
        ' with the world-space shaders, which therefore must take the same vertex inputs.
        _PN = management.GetInputLayoutByName("PN", "VsPN_pHpWnW", VertexLayoutType.VertexLayout.PositionNormal)
        _VsPNC_pHpWnW = management.GetVertexShaderByName("VsPNC_pHpWnW")
        _PNC = management.GetInputLayoutByName("PNC", "VsPNC_pHpWnW", VertexLayoutType.VertexLayout.PositionNormalColored)
        _VsPNT_pHpWnW = management.GetVertexShaderByName("VsPNT_pHpWnW")
        _PNT = management.GetInputLayoutByName("PNT", "VsPNT_pHpWnW", VertexLayoutType.VertexLayout.PositionNormalTextured)
        _VsPNCT_pHpWnW = management.GetVertexShaderByName("VsPNCT_pHpWnW")
        _PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pHpWnW", VertexLayoutType.VertexLayout.PositionNormalColoredTextured)

        _VswPN_pHpWnW = management.GetVertexShaderByName("VswPN_pHpWnW")
        _VswPNC_pHpWnW = management.GetVertexShaderByName("VswPNC_pHpWnW")
        _VswPNT_pHpWnW = management.GetVertexShaderByName("VswPNT_pHpWnW")
        _VswPNCT_pHpWnW = management.GetVertexShaderByName("VswPNCT_pHpWnW")

        'Attempt to retrieve pixel shaders from the manager.
        _PsBasicPhong1 = management.GetPixelShaderByName("PsBasicPhong1")
        _PsBasicPhong2 = management.GetPixelShaderByName("PsBasicPhong2")
        _PsBasicPhong3 = management.GetPixelShaderByName("PsBasicPhong3")
        _PsBasicPhong12 = management.GetPixelShaderByName("PsBasicPhong12")
        _PsBasicPhong13 = management.GetPixelShaderByName("PsBasicPhong13")
        _PsBasicPhong23 = management.GetPixelShaderByName("PsBasicPhong23")
        _PsBasicPhong123 = management.GetPixelShaderByName("PsBasicPhong123")
    End Sub

    ''' <summary>
    ''' Keeps the given context for later context-less calls as well. On a Nothing context it
    ''' sets InvalidContext, binds nothing and leaves the stored context untouched.
    ''' </summary>
    Public Sub Apply(context As DeviceContext, layout As VertexLayoutType.VertexLayout, objToWorld As Boolean, lightFlags As Integer)
        'Check if the context object is valid.
        If context Is Nothing Then
            'Invalid context.
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("BasicPhongShaderWrapper.Apply: Invalid context.")
            Exit Sub
        End If

        'Context is valid.
        _D3D11Context = context
        Apply(layout, objToWorld, lightFlags)
    End Sub

    ''' <summary>
    ''' Requires a stored context. LastError starts at OK for each call. lightFlags is a bit
    ''' set: 1 directional, 2 point, 4 spot. Values outside 1 to 7 leave no pixel shader bound.
    ''' </summary>
    Public Sub Apply(layout As VertexLayoutType.VertexLayout, objToWorld As Boolean, lightFlags As Integer)
        _LastError = EngineResultType.EngineResult.OK

        'Input layout and vertex shader.
        If objToWorld = False Then
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionNormal
                    _D3D11Context.InputAssembler.InputLayout = _PN
                    _D3D11Context.VertexShader.Set(_VsPN_pHpWnW)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    _D3D11Context.InputAssembler.InputLayout = _PNC
                    _D3D11Context.VertexShader.Set(_VsPNC_pHpWnW)
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNT
                    _D3D11Context.VertexShader.Set(_VsPNT_pHpWnW)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VsPNCT_pHpWnW)
                ' The error path unbinds the geometry and pixel shaders but not the input
                ' layout or vertex shader set by an earlier call. The light flags are not
                ' read.
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("BasicPhongShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select
        Else
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionNormal
                    _D3D11Context.InputAssembler.InputLayout = _PN
                    _D3D11Context.VertexShader.Set(_VswPN_pHpWnW)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    _D3D11Context.InputAssembler.InputLayout = _PNC
                    _D3D11Context.VertexShader.Set(_VswPNC_pHpWnW)
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNT
                    _D3D11Context.VertexShader.Set(_VswPNT_pHpWnW)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VswPNCT_pHpWnW)
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("BasicPhongShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select
        End If

        'Geometry shader is null because this is a non-geometry shader object.
        _D3D11Context.GeometryShader.Set(Nothing)

        'Pixel shader according to the light flags.
        Select Case lightFlags
            ' Flag bits 1, 2, 4 map to shader suffixes 1, 2, 3. For example, flags 5 =
            ' directional + spot gives PsBasicPhong13, and flags 4 = spot only gives
            ' PsBasicPhong3.
            Case 1 'Directional light.
                _D3D11Context.PixelShader.Set(_PsBasicPhong1)
            Case 2 'Point light.
                _D3D11Context.PixelShader.Set(_PsBasicPhong2)
            Case 3
                _D3D11Context.PixelShader.Set(_PsBasicPhong12)
            Case 4 'Spot light.
                _D3D11Context.PixelShader.Set(_PsBasicPhong3)
            Case 5
                _D3D11Context.PixelShader.Set(_PsBasicPhong13)
            Case 6
                _D3D11Context.PixelShader.Set(_PsBasicPhong23)
            Case 7
                _D3D11Context.PixelShader.Set(_PsBasicPhong123)
            ' Also hit by 0, negatives and values above 7. The pixel shader is unbound yet
            ' LastError stays OK.
            Case Else 'No light.
                _D3D11Context.PixelShader.Set(Nothing)
        End Select
    End Sub
End Class
