' Binds unlit shading, with color taken from per-vertex color, to a Direct3D 11 device context.
' Only the three formats that carry a color are supported: PositionColored, PositionNormalColored
' and PositionNormalColoredTextured. Each has a static and a world-transform vertex shader that
' share one input layout, and all use one pixel shader. The constructor fetches these from the
' shader management, and Apply binds the set matching the format and transform flag to the stored
' context, which the context overload replaces first.
Imports SlimDX.Direct3D11

Public Class PlainVertexColorShaderWrapper

    ' This class holds reference to vertex, geometry and pixel shaders
    ' that are used whenever an object is not lit and whose color is defined by vertex color value.
    ' It setups the graphic pipeline and sets the input layout.

    Private _D3D11Context As SlimDX.Direct3D11.DeviceContext
    ''' <summary>
    ''' Reset to OK by each call of the layout overload of Apply, so it describes only the latest
    ''' call.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult

    ' Input layouts.
    Private _PC As SlimDX.Direct3D11.InputLayout
    Private _PNC As SlimDX.Direct3D11.InputLayout
    Private _PNCT As SlimDX.Direct3D11.InputLayout


    ' Static vertex shaders
    Private _VsPC_pHc As SlimDX.Direct3D11.VertexShader
    Private _VsPNC_pHc As SlimDX.Direct3D11.VertexShader
    Private _VsPNCT_pHc As SlimDX.Direct3D11.VertexShader

    ' World transform vertex shaders
    Private _VswPC_pHc As SlimDX.Direct3D11.VertexShader
    Private _VswPNC_pHc As SlimDX.Direct3D11.VertexShader
    Private _VswPNCT_pHc As SlimDX.Direct3D11.VertexShader


    ' Pixel shaders
    Private _PsPlainVertexColor As SlimDX.Direct3D11.PixelShader

    ''' <summary>
    ''' With a Nothing management only InvalidManagement is recorded, and the context, layouts and
    ''' shaders all stay Nothing.
    ''' </summary>
    Sub New(ByVal management As ShaderManagement)

        Me._LastError = EngineResultType.EngineResult.OK

        If management Is Nothing Then
            Me._LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("PlainVertexColorShaderWrapper.New: Invalid management.")
            Exit Sub
        End If

        ' Setup default context.
        Me._D3D11Context = management.D3D11Device.ImmediateContext

        ' Setup the vertex shaders.

        Me._VsPC_pHc = management.GetVertexShaderByName("VsPC_pHc")
        Me._PC = management.GetInputLayoutByName("PC", "VsPC_pHc", VertexLayoutType.VertexLayout.PositionColored)

        Me._VsPNC_pHc = management.GetVertexShaderByName("VsPNC_pHc")
        Me._PNC = management.GetInputLayoutByName("PNC", "VsPNC_pHc", VertexLayoutType.VertexLayout.PositionNormalColored)

        Me._VsPNCT_pHc = management.GetVertexShaderByName("VsPNCT_pHc")
        Me._PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pHc", VertexLayoutType.VertexLayout.PositionNormalColoredTextured)

        ' These shaders get no layout of their own. Apply pairs each with the layout built from
        ' the static shader of the same format, so their vertex inputs must match.
        Me._VswPC_pHc = management.GetVertexShaderByName("VswPC_pHc")
        Me._VswPNC_pHc = management.GetVertexShaderByName("VswPNC_pHc")
        Me._VswPNCT_pHc = management.GetVertexShaderByName("VswPNCT_pHc")

        ' Setup the pixel shaders.
        Me._PsPlainVertexColor = management.GetPixelShaderByName("PsPlainVertexColor")

    End Sub

    Public ReadOnly Property LastError() As EngineResultType.EngineResult
        Get
            Return Me._LastError
        End Get
    End Property

    ''' <summary>
    ''' A Nothing context sets InvalidContext and returns before touching either the stored context
    ''' or the pipeline.
    ''' </summary>
    Public Sub Apply(ByVal context As SlimDX.Direct3D11.DeviceContext, layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)

        ' Change the device context if necessary and apply shaders.

        If context Is Nothing Then
            Me._LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("PlainVertexColorShaderWrapper.Apply: Invalid context.")
            Exit Sub
        End If

        Me._D3D11Context = context

        Apply(layout, objToWorld)

    End Sub

    ''' <summary>
    ''' Example: PositionNormalTextured falls to Case Else with either flag value, because that
    ''' format has no color, and the call reports UnsupportedLayout. PositionColored with objToWorld
    ''' False binds _PC and _VsPC_pHc.
    ''' </summary>
    Public Sub Apply(ByVal layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)

        ' Sets the shaders according to the given layout.

        Me._LastError = EngineResultType.EngineResult.OK

        If objToWorld = False Then

            ' Local to world transform.

            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionColored
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PC
                    Me._D3D11Context.VertexShader.Set(Me._VsPC_pHc)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNC
                    Me._D3D11Context.VertexShader.Set(Me._VsPNC_pHc)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNCT
                    Me._D3D11Context.VertexShader.Set(Me._VsPNCT_pHc)
                ' Only the geometry and pixel stages are cleared before the early return, so the
                ' input layout and vertex shader from an earlier call stay bound.
                Case Else
                    Me._D3D11Context.GeometryShader.Set(Nothing)
                    Me._D3D11Context.PixelShader.Set(Nothing)
                    Me._LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("PlainVertexColorShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select

        Else

            ' Object to world transform.

            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionColored
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PC
                    Me._D3D11Context.VertexShader.Set(Me._VswPC_pHc)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNC
                    Me._D3D11Context.VertexShader.Set(Me._VswPNC_pHc)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNCT
                    Me._D3D11Context.VertexShader.Set(Me._VswPNCT_pHc)
                Case Else
                    Me._D3D11Context.GeometryShader.Set(Nothing)
                    Me._D3D11Context.PixelShader.Set(Nothing)
                    Me._LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("PlainVertexColorShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select

        End If

        ' Set geometry shader and pixel shader.
        Me._D3D11Context.GeometryShader.Set(Nothing)
        ' This line is reached only for a supported layout. The geometry stage is cleared just
        ' above so that nothing left by another wrapper runs between the vertex and pixel stages.
        Me._D3D11Context.PixelShader.Set(Me._PsPlainVertexColor)

    End Sub


End Class
