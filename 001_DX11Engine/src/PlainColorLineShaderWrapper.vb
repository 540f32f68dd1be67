Imports SlimDX.Direct3D11

''' <summary>
''' Class containing basic shaders for line drawing.
''' </summary>
Public Class PlainColorLineShaderWrapper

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
    Private _P As InputLayout

    ''' <summary>
    ''' Input layout for shader.
    ''' </summary>
    Private _PC As InputLayout

    ''' <summary>
    ''' Input layout for shader.
    ''' </summary>
    Private _PN As InputLayout

    ''' <summary>
    ''' Input layout for shader.
    ''' </summary>
    Private _PT As InputLayout

    ''' <summary>
    ''' Input layout for shader.
    ''' </summary>
    Private _PNC As InputLayout

    ''' <summary>
    ''' Input layout for shader.
    ''' </summary>
    Private _PNT As InputLayout

    ''' <summary>
    ''' Input layout for shader.
    ''' </summary>
    Private _PNCT As InputLayout

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsP_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsPC_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsPN_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsPT_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsPNC_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsPNT_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsPNCT_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VswP_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VswPC_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VswPN_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VswPT_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VswPNC_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VswPNT_pH As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VswPNCT_pH As VertexShader

    ''' <summary>
    ''' Geomety shader for shader.
    ''' </summary>
    Private _GsLine_pH As SlimDX.Direct3D11.GeometryShader

    ''' <summary>
    ''' Pixel shader for shader.
    ''' </summary>
    Private _PsPlainColor As PixelShader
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
        ' Without management nothing is fetched: the context, every layout and every shader stay
        ' Nothing, and LastError is the only trace of the failure.
        If (management Is Nothing) Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("PlainColorLineShaderWrapper.New: Invalid management.")
            Return
        End If

        'grab context from device
        _D3D11Context = management.D3D11Device.ImmediateContext

        'grab shader and input layout from management
        _VsP_pH = management.GetVertexShaderByName("VsP_pH")
        ' Each input layout is built against the input signature of the named vertex shader. The
        ' Vsw variants below get no layout of their own and reuse these, so their vertex inputs
        ' must match the Vs shader of the same layout.
        _P = management.GetInputLayoutByName("P", "VsP_pH", VertexLayoutType.VertexLayout.PositionOnly)

        _VsPC_pH = management.GetVertexShaderByName("VsPC_pH")
        ' Layouts and vertex shaders are fetched in pairs; the layout name, shader name and
        ' VertexLayout value on each line must agree.
        _PC = management.GetInputLayoutByName("PC", "VsPC_pH", VertexLayoutType.VertexLayout.PositionColored)

        _VsPN_pH = management.GetVertexShaderByName("VsPN_pH")
        _PN = management.GetInputLayoutByName("PN", "VsPN_pH", VertexLayoutType.VertexLayout.PositionNormal)

        _VsPT_pH = management.GetVertexShaderByName("VsPT_pH")
        _PT = management.GetInputLayoutByName("PT", "VsPT_pH", VertexLayoutType.VertexLayout.PositionTextured)

        _VsPNC_pH = management.GetVertexShaderByName("VsPNC_pH")
        _PNC = management.GetInputLayoutByName("PNC", "VsPNC_pH", VertexLayoutType.VertexLayout.PositionNormalColored)

        _VsPNT_pH = management.GetVertexShaderByName("VsPNT_pH")
        _PNT = management.GetInputLayoutByName("PNT", "VsPNT_pH", VertexLayoutType.VertexLayout.PositionNormalTextured)

        _VsPNCT_pH = management.GetVertexShaderByName("VsPNCT_pH")
        _PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pH", VertexLayoutType.VertexLayout.PositionNormalColoredTextured)

        ' These pair with the layouts created above, one per vertex layout, and are chosen by
        ' Apply when objToWorld is set.
        _VswP_pH = management.GetVertexShaderByName("VswP_pH")
        _VswPC_pH = management.GetVertexShaderByName("VswPC_pH")
        _VswPN_pH = management.GetVertexShaderByName("VswPN_pH")
        _VswPT_pH = management.GetVertexShaderByName("VswPT_pH")
        _VswPNC_pH = management.GetVertexShaderByName("VswPNC_pH")
        _VswPNT_pH = management.GetVertexShaderByName("VswPNT_pH")
        _VswPNCT_pH = management.GetVertexShaderByName("VswPNCT_pH")

        ' One geometry shader serves every layout and both matrix modes.
        _GsLine_pH = management.GetGeometryShaderByName("GsLine_pH")

        _PsPlainColor = management.GetPixelShaderByName("PsPlainColor")
    End Sub

    ''' <summary>
    ''' Applies shader that draws the object as plain colored lines.
    ''' </summary>
    ''' <param name="context">Device context.</param>
    ''' <param name="layout">Layout of the object's vertices.</param>
    ''' <param name="objToWorld">Use objToWorld matrix as shader input.</param>
    Public Sub Apply(context As DeviceContext, layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)
        ' A missing context leaves LastError set and changes no pipeline state; the stored context
        ' is kept.
        If (context Is Nothing) Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("PlainColorLineShaderWrapper.Apply: Invalid context.")
            Return
        End If

        ' The given context replaces the stored one, so later calls to the overload without a
        ' context also target it.
        _D3D11Context = context
        Apply(layout, objToWorld)
    End Sub

    ''' <summary>
    ''' Apply shader that draws the object as plain colored lines.
    ''' </summary>
    ''' <param name="layout">Layout of the object's vertices.</param>
    ''' <param name="objToWorld">Use objToWorld matrix as shader input.</param>
    Public Sub Apply(layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)
        ' Reset first so LastError reports only this call.
        _LastError = EngineResultType.EngineResult.OK

        ' Both branches bind the same input layout per vertex layout and differ only in the vertex
        ' shader: Vs without objToWorld, Vsw with it.
        If (Not objToWorld) Then
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionOnly
                    _D3D11Context.InputAssembler.InputLayout = _P
                    _D3D11Context.VertexShader.Set(_VsP_pH)
                Case VertexLayoutType.VertexLayout.PositionColored
                    _D3D11Context.InputAssembler.InputLayout = _PC
                    _D3D11Context.VertexShader.Set(_VsPC_pH)
                Case VertexLayoutType.VertexLayout.PositionNormal
                    _D3D11Context.InputAssembler.InputLayout = _PN
                    _D3D11Context.VertexShader.Set(_VsPN_pH)
                Case VertexLayoutType.VertexLayout.PositionTextured
                    _D3D11Context.InputAssembler.InputLayout = _PT
                    _D3D11Context.VertexShader.Set(_VsPT_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    _D3D11Context.InputAssembler.InputLayout = _PNC
                    _D3D11Context.VertexShader.Set(_VsPNC_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNT
                    _D3D11Context.VertexShader.Set(_VsPNT_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VsPNCT_pH)
                ' Unsupported layout: only the geometry and pixel stages are cleared; the input
                ' layout and vertex shader from an earlier call stay bound.
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("PlainColorLineShaderWrapper.Apply: Unsupported layout.")
                    Return
            End Select
        Else
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionOnly
                    _D3D11Context.InputAssembler.InputLayout = _P
                    _D3D11Context.VertexShader.Set(_VswP_pH)
                Case VertexLayoutType.VertexLayout.PositionColored
                    _D3D11Context.InputAssembler.InputLayout = _PC
                    _D3D11Context.VertexShader.Set(_VswPC_pH)
                Case VertexLayoutType.VertexLayout.PositionNormal
                    _D3D11Context.InputAssembler.InputLayout = _PN
                    _D3D11Context.VertexShader.Set(_VswPN_pH)
                Case VertexLayoutType.VertexLayout.PositionTextured
                    _D3D11Context.InputAssembler.InputLayout = _PT
                    _D3D11Context.VertexShader.Set(_VswPT_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    _D3D11Context.InputAssembler.InputLayout = _PNC
                    _D3D11Context.VertexShader.Set(_VswPNC_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNT
                    _D3D11Context.VertexShader.Set(_VswPNT_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VswPNCT_pH)
                ' Same handling as the branch without objToWorld.
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("PlainColorLineShaderWrapper.Apply: Unsupported layout.")
                    Return
            End Select
        End If
        ' Reached only for a supported layout; set after the Select so both branches share these
        ' two stages.
        _D3D11Context.GeometryShader.Set(_GsLine_pH)
        _D3D11Context.PixelShader.Set(_PsPlainColor)
    End Sub

#End Region
End Class
