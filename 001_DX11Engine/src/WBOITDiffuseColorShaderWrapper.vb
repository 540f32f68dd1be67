' Binds, on a device context, an input layout and vertex shader chosen by vertex format and by
' whether an object-to-world transform is wanted, then unbinds the geometry shader and binds one
' weighted blended order-independent transparency pixel shader. All shaders and layouts are looked
' up by name from ShaderManagement once, in the constructor. Apply only sets pipeline state and
' draws nothing. Apply with a context stores that context, so later calls without one target the
' same context.
Imports SlimDX.D3DCompiler
Imports SlimDX.D3DCompiler.ShaderFlags
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI


''' <summary>
''' A simple diffuse lambertian lighting shader.
''' </summary>
''' <remarks> </remarks>
Public Class WBOITDiffuseColorShaderWrapper

    Private _D3D11Context As DeviceContext
    ''' <summary>
    ''' Reset to OK at the start of each Apply without a context, so it reflects only the latest
    ''' call; Apply with a Nothing context sets InvalidContext instead.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

    'Input layouts
    Dim _PN As InputLayout
    Dim _PNC As InputLayout
    Dim _PNT As InputLayout
    Dim _PNCT As InputLayout

    'Vertex Shader
    Dim _VsPN_pHnW As VertexShader
    Dim _VsPNC_pHnW As VertexShader
    Dim _VsPNT_pHnW As VertexShader
    Dim _VsPNCT_pHnW As VertexShader

    ''' <summary>
    ''' Used when objToWorld is True; they have no layouts of their own and run with the same four
    ''' layouts as the matching non-w shaders.
    ''' </summary>
    Dim _VswPN_pHnW As VertexShader
    Dim _VswPNC_pHnW As VertexShader
    Dim _VswPNT_pHnW As VertexShader
    Dim _VswPNCT_pHnW As VertexShader

    'Pixel Shader
    Dim _PsLambertColorWBOIT As PixelShader

    ''' <summary>
    ''' Each layout is built from the input signature of its non-w vertex shader, so each w variant
    ''' must accept the same vertex inputs for the shared layout to match. When management is
    ''' Nothing no field is set and LastError is InvalidManagement.
    ''' </summary>
    Public Sub New(ByVal management As ShaderManagement)

        If management Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("WBOITDiffuseColorShaderWrapper.New: Invalid management.")
        Else
            'Get device context
            _D3D11Context = management.D3D11Device.ImmediateContext

            'Vertices & Normals shaders
            _VsPN_pHnW = management.GetVertexShaderByName("VsPN_pHnW")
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

            'Pixels shaders
            _PsLambertColorWBOIT = management.GetPixelShaderByName("PsLambertColorWBOIT")

        End If

    End Sub

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property


    ''' <summary>
    ''' Apply the shader on the current context.
    ''' </summary>
    ''' <param name="context">The Context where the shader will be applied.</param>
    ''' <param name="layout">The VertexLayoutType of the meshes.</param>
    ''' <remarks>Use this method only if the context has changed since the last call of Apply, if not, use the method without parameter.</remarks>
    Public Sub Apply(ByVal context As DeviceContext, ByVal layout As VertexLayoutType.VertexLayout, ByVal objToWorld As Boolean)

        ' A Nothing context leaves the stored context and the pipeline untouched; only LastError
        ' and the console record the problem.
        If context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("WBOITDiffuseColorShaderWrapper.Apply: Invalid context.")
        Else
            _D3D11Context = context
            Apply(layout, objToWorld)
        End If

    End Sub

    ''' <summary>
    ''' Apply the shader on the current context.
    ''' </summary>
    ''' <param name="layout">The VertexLayoutType of the meshes.</param>
    ''' <remarks> </remarks>
    Public Sub Apply(ByVal layout As VertexLayoutType.VertexLayout, ByVal objToWorld As Boolean)
        _LastError = EngineResultType.EngineResult.OK

        'Set input layout and vertex shader
        If objToWorld = False Then
            ' Example: PositionNormalColored with objToWorld False binds _PNC and VsPNC_pHnW; with
            ' True it binds _PNC and VswPNC_pHnW.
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
                ' For any other layout the geometry and pixel shaders are unbound, but the
                ' previous input layout and vertex shader stay bound, and the method returns
                ' before the WBOIT pixel shader is set.
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("WBOITDiffuseColorShaderWrapper.Apply: Unsupported layout.")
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
                    Console.WriteLine("WBOITDiffuseColorShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select

        End If

        ' Clearing the geometry shader stops a stage left bound by an earlier pass from running
        ' between this vertex shader and the pixel shader.
        _D3D11Context.GeometryShader.Set(Nothing)
        _D3D11Context.PixelShader.Set(_PsLambertColorWBOIT)

    End Sub

End Class
