Imports SlimDX.Direct3D11

''' <summary>
''' Shader for the background quad.
''' </summary>
Public Class BackgroundShaderWrapper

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
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsPC_NDC As VertexShader

    ''' <summary>
    ''' Pixel shader for shader.
    ''' </summary>
    Private _PsBackground As PixelShader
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
        ' Without management the context, layout and shaders stay Nothing; only LastError reports
        ' it.
        If (management Is Nothing) Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("BackgroundShaderWrapper.New: Invalid management.")
            Return
        End If

        'grab context from device
        _D3D11Context = management.D3D11Device.ImmediateContext

        'grab shader and input layout from management
        _VsPC_NDC = management.GetVertexShaderByName("VsPC_NDC")
        _PC = management.GetInputLayoutByName("PC", "VsPC_NDC", VertexLayoutType.VertexLayout.PositionColored)
        _PsBackground = management.GetPixelShaderByName("PsBackground")
    End Sub

    ''' <summary>
    ''' Applies shader used to draw background quad.
    ''' </summary>
    ''' <param name="context">Device context.</param>
    Public Sub Apply(context As DeviceContext)
        If (context Is Nothing) Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("BackgroundShaderWrapper.Apply: Invalid context.")
            Return
        End If

        ' The given context replaces the stored one for later Apply calls without a context.
        _D3D11Context = context
        Apply()
    End Sub

    ''' <summary>
    ''' Applies shader used to draw background quad.
    ''' </summary>
    Public Sub Apply()
        ' LastError is not reset here, so an earlier InvalidContext or InvalidManagement stays
        ' visible after a successful call.
        _D3D11Context.InputAssembler.InputLayout = _PC
        _D3D11Context.VertexShader.Set(_VsPC_NDC)
        ' Pipeline state persists between draws; clearing the geometry stage stops a line geometry
        ' shader bound by another wrapper from running on the quad.
        _D3D11Context.GeometryShader.Set(Nothing)
        _D3D11Context.PixelShader.Set(_PsBackground)
    End Sub

#End Region
End Class
