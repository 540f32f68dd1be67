Imports SlimDX.Direct3D11

''' <summary>
''' Binds shaders that draw lines colored per vertex. Only layouts carrying a color
''' (PositionColored, PositionNormalColored, PositionNormalColoredTextured) are accepted.
''' </summary>
Public Class PlainVertexColorLineShaderWrapper

#Region "Variables"
    ''' <summary>
    ''' Device context.
    ''' </summary>
    Private _D3D11Context As DeviceContext

    ''' <summary>
    ''' Last error.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

    ''' <summary>
    ''' Input layout for shader.
    ''' </summary>
    Private _PC As InputLayout

    ''' <summary>
    ''' Input layout for shader.
    ''' </summary>
    Private _PNC As InputLayout

    ''' <summary>
    ''' Input layout for shader.
    ''' </summary>
    Private _PNCT As InputLayout

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsPC_pHc As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsPNC_pHc As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsPNCT_pHc As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VswPC_pHc As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VswPNC_pHc As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VswPNCT_pHc As VertexShader

    ''' <summary>
    ''' Geomety shader for shader.
    ''' </summary>
    Private _GsLine_pHc As SlimDX.Direct3D11.GeometryShader

    ''' <summary>
    ''' Pixel shader for shader.
    ''' </summary>
    Private _PsPlainVertexColor As PixelShader
#End Region

#Region "Properties"
    ''' <summary>
    ''' Last error.
    ''' </summary>
    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property
#End Region

#Region "Functions"

    ''' <summary>
    ''' New instance.
    ''' </summary>
    ''' <param name="management">Shader- and inputlayout management.</param>
    Public Sub New(management As ShaderManagement)
        ' Without management the context, layouts and shaders stay Nothing; only LastError reports
        ' it.
        If (management Is Nothing) Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("PlainVertexColorLineShaderWrapper.New: Invalid management.")
            Return
        End If

        'grab context from device
        _D3D11Context = management.D3D11Device.ImmediateContext

        'grab shader and input layout from management
        _VsPC_pHc = management.GetVertexShaderByName("VsPC_pHc")
        ' Each layout is built against the signature of its Vs shader; the Vsw shaders below reuse
        ' these layouts, so their vertex inputs must match.
        _PC = management.GetInputLayoutByName("PC", "VsPC_pHc", VertexLayoutType.VertexLayout.PositionColored)
        _VsPNC_pHc = management.GetVertexShaderByName("VsPNC_pHc")
        _PNC = management.GetInputLayoutByName("PNC", "VsPNC_pHc", VertexLayoutType.VertexLayout.PositionNormalColored)
        _VsPNCT_pHc = management.GetVertexShaderByName("VsPNCT_pHc")
        _PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pHc", VertexLayoutType.VertexLayout.PositionNormalColoredTextured)

        _VswPC_pHc = management.GetVertexShaderByName("VswPC_pHc")
        _VswPNC_pHc = management.GetVertexShaderByName("VswPNC_pHc")
        _VswPNCT_pHc = management.GetVertexShaderByName("VswPNCT_pHc")

        ' One geometry shader serves all three layouts and both matrix modes.
        _GsLine_pHc = management.GetGeometryShaderByName("GsLine_pHc")

        _PsPlainVertexColor = management.GetPixelShaderByName("PsPlainVertexColor")
    End Sub

    ''' <summary>
    ''' Applies shader that draws the object as plain vertex colored lines.
    ''' </summary>
    ''' <param name="context">Device context</param>
    ''' <param name="layout">Layout of the object's vertices.</param>
    ''' <param name="objToWorld">Use objToWorld matrix as shader input.</param>
    Public Sub Apply(context As DeviceContext, layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)
        ' A missing context leaves LastError set and changes no pipeline state.
        If (context Is Nothing) Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("PlainVertexColorLineShaderWrapper.Apply: Invalid context.")
            Return
        End If

        ' The given context replaces the stored one for later calls without a context.
        _D3D11Context = context
        Apply(layout, objToWorld)
    End Sub

    ''' <summary>
    ''' Applies shader that draws the object as plain vertex colored lines.
    ''' </summary>
    ''' <param name="layout">Layout of the object's vertices.</param>
    ''' <param name="objToWorld">Use objToWorld matrix as shader input.</param>
    Public Sub Apply(layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)
        ' Reset first so LastError reports only this call.
        _LastError = EngineResultType.EngineResult.OK

        ' Both branches share the layouts and differ only in the vertex shader: Vs without
        ' objToWorld, Vsw with it.
        If (Not objToWorld) Then
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionColored
                    _D3D11Context.InputAssembler.InputLayout = _PC
                    _D3D11Context.VertexShader.Set(_VsPC_pHc)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    _D3D11Context.InputAssembler.InputLayout = _PNC
                    _D3D11Context.VertexShader.Set(_VsPNC_pHc)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VsPNCT_pHc)
                ' Layouts without color, such as PositionOnly or PositionNormalTextured, end here;
                ' only the geometry and pixel stages are cleared, and the earlier input layout and
                ' vertex shader stay bound.
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("PlainVertexColorLineShaderWrapper.Apply: Unsupported layout.")
                    Return
            End Select
        Else
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionColored
                    _D3D11Context.InputAssembler.InputLayout = _PC
                    _D3D11Context.VertexShader.Set(_VswPC_pHc)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    _D3D11Context.InputAssembler.InputLayout = _PNC
                    _D3D11Context.VertexShader.Set(_VswPNC_pHc)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VswPNCT_pHc)
                ' Same handling as the branch without objToWorld.
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("PlainVertexColorLineShaderWrapper.Apply: Unsupported layout.")
                    Return
            End Select
        End If
        ' Reached only for a supported layout; shared by both branches.
        _D3D11Context.GeometryShader.Set(_GsLine_pHc)
        _D3D11Context.PixelShader.Set(_PsPlainVertexColor)
    End Sub

#End Region
End Class
