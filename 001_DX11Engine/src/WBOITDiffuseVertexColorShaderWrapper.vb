Imports SlimDX
Imports SlimDX.Direct3D11

''' <summary>
''' Binds the input layout, vertex shader and the single vertex-color Lambert pixel shader for
''' the weighted blended transparency pass. Only layouts that carry a color can be drawn. No
''' light flags are taken, so the pixel shader never varies.
''' </summary>
Public Class WBOITDiffuseVertexColorShaderWrapper
    'Member variables.
    Dim _D3D11Context As DeviceContext 'Direct3D 11 device context.
    Dim _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK 'Result of the last operation.

    'Input layouts.
    Dim _PNC As InputLayout 'Pos, Normal, Color.
    Dim _PNCT As InputLayout 'Pos, Normal, Color, Tex.

    'Vertex shaders.
    Dim _VsPNC_pHnWc As VertexShader 'Pos, Normal, Color.       Hull normal affected. Local space.
    Dim _VsPNCT_pHnWc As VertexShader 'Pos, Normal, Color, Tex. Hull normal affected. Local space.
    Dim _VswPNC_pHnWc As VertexShader 'Pos, Normal, Color.       Hull normal affected. World space.
    Dim _VswPNCT_pHnWc As VertexShader 'Pos, Normal, Color, Tex. Hull normal affected. World space.

    'Pixel shaders.
    Dim _PsLambertVertexColorWBOIT As PixelShader 'Lambert based on vertex color.

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

    Public Sub New(management As ShaderManagement)
        'Check if the management object is valid. If invalid the shaders can not be retrieved.
        If management Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("WBOITDiffuseVertexColorShaderWrapper.New: Invalid management.")
            Exit Sub
        End If

        'Management is valid.
        _D3D11Context = management.D3D11Device.ImmediateContext

        'Attempt to retrieve vertex shaders and layouts from the manager.
        _VsPNC_pHnWc = management.GetVertexShaderByName("VsPNC_pHnWc")
        ' Each input layout is built against the local-space shader's signature and reused for
        ' the matching world-space shader, so both shaders of a layout must accept the same
        ' vertex inputs.
        _PNC = management.GetInputLayoutByName("PNC", "VsPNC_pHnWc", VertexLayoutType.VertexLayout.PositionNormalColored)
        _VsPNCT_pHnWc = management.GetVertexShaderByName("VsPNCT_pHnWc")
        _PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pHnWc", VertexLayoutType.VertexLayout.PositionNormalColoredTextured)

        _VswPNC_pHnWc = management.GetVertexShaderByName("VswPNC_pHnWc")
        _VswPNCT_pHnWc = management.GetVertexShaderByName("VswPNCT_pHnWc")

        'Attempt to retrieve pixel shaders from the manager.
        _PsLambertVertexColorWBOIT = management.GetPixelShaderByName("PsLambertVertexColorWBOIT")
    End Sub

    ''' <summary>
    ''' Stores the given context, so later calls of the context-less overload draw into it too.
    ''' A Nothing context sets InvalidContext and keeps the previous context.
    ''' </summary>
    Public Sub Apply(context As DeviceContext, layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)
        'Check if the context object is valid.
        If context Is Nothing Then
            'Invalid context.
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("WBOITDiffuseVertexColorShaderWrapper.Apply: Invalid context.")
            Exit Sub
        End If

        'Context is valid.
        _D3D11Context = context
        Apply(layout, objToWorld)
    End Sub

    ''' <summary>
    ''' Needs a context from New or from an earlier call that passed one. LastError is reset to
    ''' OK first, so it reports only this call.
    ''' </summary>
    Public Sub Apply(layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)
        _LastError = EngineResultType.EngineResult.OK

        'Input layout and vertex shader.
        If objToWorld = False Then
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    _D3D11Context.InputAssembler.InputLayout = _PNC
                    _D3D11Context.VertexShader.Set(_VsPNC_pHnWc)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VsPNCT_pHnWc)
                ' Geometry and pixel shaders are unbound so nothing is drawn with mismatched
                ' shaders. The input layout and vertex shader from the previous call stay
                ' bound.
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("WBOITDiffuseVertexColorShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select
        Else
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    _D3D11Context.InputAssembler.InputLayout = _PNC
                    _D3D11Context.VertexShader.Set(_VswPNC_pHnWc)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VswPNCT_pHnWc)
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("WBOITDiffuseVertexColorShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select
        End If

        'Geometry shader is null because this is a non-geometry shader object.
        _D3D11Context.GeometryShader.Set(Nothing)

        'Pixel shader as a Lambert based on vertex color.
        _D3D11Context.PixelShader.Set(_PsLambertVertexColorWBOIT)
    End Sub
End Class
