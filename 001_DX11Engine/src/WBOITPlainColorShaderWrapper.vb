' Binds an input layout and vertex shader for any of seven vertex formats together with one pixel
' shader, leaving blending and render targets to the caller. Construction pulls fourteen vertex
' shaders from the ShaderManagement, a _pH set and a Vsw set, and creates the seven layouts only
' against the _pH shaders, which the Vsw set then shares. Apply(layout, objToWorld) selects the
' set by the flag and the pair by the format, and Apply(context, …) swaps the stored context
' first. LastError holds the result of the latest call.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class WBOITPlainColorShaderWrapper

    ''' <summary>
    ''' Initially the device's immediate context; a context passed to Apply(context, …) replaces it
    ''' and stays in use for later calls.
    ''' </summary>
    Private _D3D11Context As DeviceContext
    ''' <summary>
    ''' InvalidManagement after a failed construction; otherwise OK, InvalidContext or
    ''' UnsupportedLayout from the last Apply.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK
    ' Vertex Layouts
    Private _P As InputLayout
    Private _PC As InputLayout
    Private _PN As InputLayout
    Private _PT As InputLayout
    Private _PNC As InputLayout
    Private _PNT As InputLayout
    Private _PNCT As InputLayout
    ' Vertex Shaders
    Private _VsP_pH As VertexShader
    Private _VsPC_pH As VertexShader
    Private _VsPN_pH As VertexShader
    Private _VsPT_pH As VertexShader
    Private _VsPNC_pH As VertexShader
    Private _VsPNT_pH As VertexShader
    Private _VsPNCT_pH As VertexShader
    Private _VswP_pH As VertexShader
    Private _VswPC_pH As VertexShader
    Private _VswPN_pH As VertexShader
    Private _VswPT_pH As VertexShader
    Private _VswPNC_pH As VertexShader
    Private _VswPNT_pH As VertexShader
    Private _VswPNCT_pH As VertexShader
    ' Pixel Shaders
    Private _PsPlainColorWBOIT As PixelShader

#Region "Properties"

    Public ReadOnly Property LastError() As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

#End Region

#Region "Construction"

    Sub New(ByVal management As ShaderManagement)
        If IsNothing(management) = True Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("WBOITPlainColorShaderWrapper.New: Invalid management.")
            Return
        End If

        ' A Nothing management returns before here, so every shader and layout field stays Nothing
        ' and only LastError shows the failure.
        Me._D3D11Context = management.D3D11Device.ImmediateContext

        ' Vertex shaders and vertex layouts
        Me._VsP_pH = management.GetVertexShaderByName("VsP_pH")
        ' Direct3D 11 checks a layout against the shader whose signature built it; the Vsw shader
        ' of the same format is bound with this layout later, so its inputs must match.
        Me._P = management.GetInputLayoutByName("P", "VsP_pH", VertexLayoutType.VertexLayout.PositionOnly)
        Me._VsPC_pH = management.GetVertexShaderByName("VsPC_pH")
        Me._PC = management.GetInputLayoutByName("PC", "VsPC_pH", VertexLayoutType.VertexLayout.PositionColored)
        Me._VsPN_pH = management.GetVertexShaderByName("VsPN_pH")
        Me._PN = management.GetInputLayoutByName("PN", "VsPN_pH", VertexLayoutType.VertexLayout.PositionNormal)
        Me._VsPT_pH = management.GetVertexShaderByName("VsPT_pH")
        Me._PT = management.GetInputLayoutByName("PT", "VsPT_pH", VertexLayoutType.VertexLayout.PositionTextured)
        Me._VsPNC_pH = management.GetVertexShaderByName("VsPNC_pH")
        Me._PNC = management.GetInputLayoutByName("PNC", "VsPNC_pH", VertexLayoutType.VertexLayout.PositionNormalColored)
        Me._VsPNT_pH = management.GetVertexShaderByName("VsPNT_pH")
        Me._PNT = management.GetInputLayoutByName("PNT", "VsPNT_pH", VertexLayoutType.VertexLayout.PositionNormalTextured)
        Me._VsPNCT_pH = management.GetVertexShaderByName("VsPNCT_pH")
        Me._PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pH", VertexLayoutType.VertexLayout.PositionNormalColoredTextured)
        ' The Vsw shaders have no layouts of their own; Apply pairs each with the layout of its
        ' format built above.
        Me._VswP_pH = management.GetVertexShaderByName("VswP_pH")
        Me._VswPC_pH = management.GetVertexShaderByName("VswPC_pH")
        Me._VswPN_pH = management.GetVertexShaderByName("VswPN_pH")
        Me._VswPT_pH = management.GetVertexShaderByName("VswPT_pH")
        Me._VswPNC_pH = management.GetVertexShaderByName("VswPNC_pH")
        Me._VswPNT_pH = management.GetVertexShaderByName("VswPNT_pH")
        Me._VswPNCT_pH = management.GetVertexShaderByName("VswPNCT_pH")

        ' Pixel shaders
        Me._PsPlainColorWBOIT = management.GetPixelShaderByName("PsPlainColorWBOIT")
    End Sub

#End Region

#Region "Methods"

    Public Sub Apply(ByVal context As DeviceContext, ByVal layout As VertexLayoutType.VertexLayout, ByVal objToWorld As Boolean)
        ' A Nothing context keeps the stored context and skips the inner Apply, so InvalidContext
        ' is left in LastError.
        If IsNothing(context) = True Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("WBOITPlainColorShaderWrapper.Apply: Invalid context.")
            Return
        End If

        ' The inner Apply and any later call without a context bind onto this stored context.
        _D3D11Context = context
        Apply(layout, objToWorld)
    End Sub
    Public Sub Apply(ByVal layout As VertexLayoutType.VertexLayout, ByVal objToWorld As Boolean)
        ' Resetting here means LastError reports only this call; the unsupported-layout branch is
        ' the only place that changes it again.
        _LastError = EngineResultType.EngineResult.OK ' reset no error at this stage

        ' ## LayOuts and Vertex Shaders
        If objToWorld = False Then ' use for picking
            ' The flag changes only the vertex shader; for example PositionColored binds _PC with
            ' _VsPC_pH when objToWorld is False and _PC with _VswPC_pH when True.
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
                ' Unknown formats clear the geometry and pixel stages, keep whatever layout and
                ' vertex shader were bound before, record UnsupportedLayout and return without
                ' binding this wrapper's pixel shader.
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("WBOITPlainColorShaderWrapper.Apply: Unsupported layout.")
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
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("WBOITPlainColorShaderWrapper.Apply: Unsupported layout.")
                    Return
            End Select
        End If
        ' Geometry shader
        _D3D11Context.GeometryShader.Set(Nothing)
        ' Pixel shader
        _D3D11Context.PixelShader.Set(_PsPlainColorWBOIT)
    End Sub

#End Region

End Class
