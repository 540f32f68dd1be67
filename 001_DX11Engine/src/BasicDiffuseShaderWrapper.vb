Imports SlimDX
Imports SlimDX.Direct3D11

''' <summary>
''' Binds the input layout and vertex shader by vertex layout and object-to-world mode, then a
''' Lambert pixel shader chosen by the active light types. All four position-normal layouts are
''' accepted.
''' </summary>
Public Class BasicDiffuseShaderWrapper
    'Member variables.
    Dim _D3D11Context As DeviceContext 'Direct3D 11 device context.
    Dim _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK 'Result of the last operation.

    'Input layouts.
    Dim _PN As InputLayout 'Pos, Normal.
    Dim _PNC As InputLayout 'Pos, Normal, Color.
    Dim _PNT As InputLayout 'Pos, Normal, Tex.
    Dim _PNCT As InputLayout 'Pos, Normal, Color, Tex.

    'Vertex shaders.
    Dim _VsPN_pHnW As VertexShader 'Pos, Normal.               Hull normal affected. Local space.
    Dim _VsPNC_pHnW As VertexShader 'Pos, Normal, Color.       Hull normal affected. Local space.
    Dim _VsPNT_pHnW As VertexShader 'Pos, Normal, Tex.         Hull normal affected. Local space.
    Dim _VsPNCT_pHnW As VertexShader 'Pos, Normal, Color, Tex. Hull normal affected. Local space.
    Dim _VswPN_pHnW As VertexShader 'Pos, Normal.               Hull normal affected. World space.
    Dim _VswPNC_pHnW As VertexShader 'Pos, Normal, Color.       Hull normal affected. World space.
    Dim _VswPNT_pHnW As VertexShader 'Pos, Normal, Tex.         Hull normal affected. World space.
    Dim _VswPNCT_pHnW As VertexShader 'Pos, Normal, Color, Tex. Hull normal affected. World space.

    'Pixel shaders.
    Dim _PsBasicLambert1 As PixelShader 'Basic Lambert in pixel shader. Directional.
    Dim _PsBasicLambert2 As PixelShader 'Basic Lambert in pixel shader. Point.
    Dim _PsBasicLambert3 As PixelShader 'Basic Lambert in pixel shader. Spot.
    ''' <summary>
    ''' Combined pixel shaders, named by the light types they handle together, e.g. 12 =
    ''' directional and point.
    ''' </summary>
    Dim _PsBasicLambert12 As PixelShader
    Dim _PsBasicLambert13 As PixelShader
    Dim _PsBasicLambert23 As PixelShader
    Dim _PsBasicLambert123 As PixelShader

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

    ''' <summary>
    ''' With Nothing management no shader is loaded and no context is stored, so the
    ''' context-less Apply cannot be used until a context is given.
    ''' </summary>
    Public Sub New(management As ShaderManagement)
        'Check if the management object is valid. If invalid the shaders can not be retrieved.
        If management Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("BasicDiffuseShaderWrapper.New: Invalid management.")
            Exit Sub
        End If

        'Management is valid.
        _D3D11Context = management.D3D11Device.ImmediateContext

        'Attempt to retrieve vertex shaders and layouts from the manager.
        _VsPN_pHnW = management.GetVertexShaderByName("VsPN_pHnW")
        ' Each input layout is created against the local-space shader and reused for the
        ' world-space shader of the same layout, so both must share one vertex input
        ' signature.
        _PN = management.GetInputLayoutByName("PN", "VsPN_pHnW", VertexLayoutType.VertexLayout.PositionNormal)
        _VsPNC_pHnW = management.GetVertexShaderByName("VsPNC_pHnW")
        _PNC = management.GetInputLayoutByName("PNC", "VsPNC_pHnW", VertexLayoutType.VertexLayout.PositionNormalColored)
        _VsPNT_pHnW = management.GetVertexShaderByName("VsPNT_pHnW")
        _PNT = management.GetInputLayoutByName("PNT", "VsPNT_pHnW", VertexLayoutType.VertexLayout.PositionNormalTextured)
        _VsPNCT_pHnW = management.GetVertexShaderByName("VsPNCT_pHnW")
        _PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pHnW", VertexLayoutType.VertexLayout.PositionNormalColoredTextured)

        _VswPN_pHnW = management.GetVertexShaderByName("VswPN_pHnW")
        _VswPNC_pHnW = management.GetVertexShaderByName("VswPNC_pHnW")
        _VswPNT_pHnW = management.GetVertexShaderByName("VswPNT_pHnW")
        _VswPNCT_pHnW = management.GetVertexShaderByName("VswPNCT_pHnW")

        'Attempt to retrieve pixel shaders from the manager.
        _PsBasicLambert1 = management.GetPixelShaderByName("PsBasicLambert1")
        _PsBasicLambert2 = management.GetPixelShaderByName("PsBasicLambert2")
        _PsBasicLambert3 = management.GetPixelShaderByName("PsBasicLambert3")
        _PsBasicLambert12 = management.GetPixelShaderByName("PsBasicLambert12")
        _PsBasicLambert13 = management.GetPixelShaderByName("PsBasicLambert13")
        _PsBasicLambert23 = management.GetPixelShaderByName("PsBasicLambert23")
        _PsBasicLambert123 = management.GetPixelShaderByName("PsBasicLambert123")
    End Sub

    ''' <summary>
    ''' Stores the given context for this and later context-less calls. A Nothing context sets
    ''' InvalidContext, binds nothing and keeps the previous context.
    ''' </summary>
    Public Sub Apply(context As DeviceContext, layout As VertexLayoutType.VertexLayout, objToWorld As Boolean, lightFlags As Integer)
        'Check if the context object is valid.
        If context Is Nothing Then
            'Invalid context.
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("BasicDiffuseShaderWrapper.Apply: Invalid context.")
            Exit Sub
        End If

        'Context is valid.
        _D3D11Context = context
        Apply(layout, objToWorld, lightFlags)
    End Sub

    ''' <summary>
    ''' Requires a context set by New or by the overload above. LastError is reset to OK first.
    ''' lightFlags is read as a bit set: 1 directional, 2 point, 4 spot.
    ''' </summary>
    Public Sub Apply(layout As VertexLayoutType.VertexLayout, objToWorld As Boolean, lightFlags As Integer)
        _LastError = EngineResultType.EngineResult.OK

        'Input layout and vertex shader.
        If objToWorld = False Then
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionNormal
                    _D3D11Context.InputAssembler.InputLayout = _PN
                    _D3D11Context.VertexShader.Set(_VsPN_pHnW)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    _D3D11Context.InputAssembler.InputLayout = _PNC
                    _D3D11Context.VertexShader.Set(_VsPNC_pHnW)
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNT
                    _D3D11Context.VertexShader.Set(_VsPNT_pHnW)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VsPNCT_pHnW)
                ' Geometry and pixel shaders are cleared and the light flags are ignored. The
                ' previous input layout and vertex shader stay bound.
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("BasicDiffuseShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select
        Else
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionNormal
                    _D3D11Context.InputAssembler.InputLayout = _PN
                    _D3D11Context.VertexShader.Set(_VswPN_pHnW)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    _D3D11Context.InputAssembler.InputLayout = _PNC
                    _D3D11Context.VertexShader.Set(_VswPNC_pHnW)
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNT
                    _D3D11Context.VertexShader.Set(_VswPNT_pHnW)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VswPNCT_pHnW)
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("BasicDiffuseShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select
        End If

        'Geometry shader is null because this is a non-geometry shader object.
        _D3D11Context.GeometryShader.Set(Nothing)

        'Pixel shader according to the light flags.
        Select Case lightFlags
            ' The shader suffix digits name light types 1, 2, 3, while the flag bits are 1, 2,
            ' 4. So flags 3 = directional + point gives PsBasicLambert12, 4 = spot alone gives
            ' PsBasicLambert3, and 6 = point + spot gives PsBasicLambert23.
            Case 1 'Directional light.
                _D3D11Context.PixelShader.Set(_PsBasicLambert1)
            Case 2 'Point light.
                _D3D11Context.PixelShader.Set(_PsBasicLambert2)
            Case 3
                _D3D11Context.PixelShader.Set(_PsBasicLambert12)
            Case 4 'Spot light.
                _D3D11Context.PixelShader.Set(_PsBasicLambert3)
            Case 5
                _D3D11Context.PixelShader.Set(_PsBasicLambert13)
            Case 6
                _D3D11Context.PixelShader.Set(_PsBasicLambert23)
            Case 7
                _D3D11Context.PixelShader.Set(_PsBasicLambert123)
            ' Catches 0, negatives and any value above 7. The pixel shader is unbound but
            ' LastError stays OK, so this case cannot be told apart from success through
            ' LastError.
            Case Else 'No light.
                _D3D11Context.PixelShader.Set(Nothing)
        End Select
    End Sub
End Class
