' Binds unlit plain-color shading to a Direct3D 11 device context for seven vertex formats. The
' constructor gets everything from the shader management: an input layout and a static vertex
' shader for each format, a world-transform vertex shader for each format, and a single pixel
' shader. Apply then binds the layout and vertex shader that match the format and the transform
' flag. The context overload of Apply only replaces the stored context before delegating, so the
' context passed last stays in use for later calls. Failures are reported through LastError and a
' console message.
Imports SlimDX.Direct3D11

Public Class PlainColorShaderWrapper

    ' This class holds reference to shaders used to paint meshes with a plain color.

    ' We don't use any texture with these shaders.
    ' The pixel shader is very simple and just assigns a plain color, no lighting.
    ' This wrapper setups the graphic pipeline and sets the input layout.

    Private _D3D11Context As SlimDX.Direct3D11.DeviceContext
    ''' <summary>
    ''' Describes only the most recent constructor or Apply call, because the layout overload of
    ''' Apply resets it to OK before doing anything else.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult

    ' Input layouts.
    Private _P As SlimDX.Direct3D11.InputLayout
    Private _PC As SlimDX.Direct3D11.InputLayout
    Private _PN As SlimDX.Direct3D11.InputLayout
    Private _PT As SlimDX.Direct3D11.InputLayout
    Private _PNC As SlimDX.Direct3D11.InputLayout
    Private _PNT As SlimDX.Direct3D11.InputLayout
    Private _PNCT As SlimDX.Direct3D11.InputLayout

    ' Static vertex shader
    Private _VsP_pH As SlimDX.Direct3D11.VertexShader
    Private _VsPC_pH As SlimDX.Direct3D11.VertexShader
    Private _VsPN_pH As SlimDX.Direct3D11.VertexShader
    Private _VsPT_pH As SlimDX.Direct3D11.VertexShader
    Private _VsPNC_pH As SlimDX.Direct3D11.VertexShader
    Private _VsPNT_pH As SlimDX.Direct3D11.VertexShader
    Private _VsPNCT_pH As SlimDX.Direct3D11.VertexShader

    ' World transform vertex shader
    Private _VswP_pH As SlimDX.Direct3D11.VertexShader
    ''' <summary>
    ''' No input layout is built for these world-transform shaders. Apply binds each one with the
    ''' layout made from the static shader of the same format, so each must take the same vertex
    ''' input as its static counterpart.
    ''' </summary>
    Private _VswPC_pH As SlimDX.Direct3D11.VertexShader
    Private _VswPN_pH As SlimDX.Direct3D11.VertexShader
    Private _VswPT_pH As SlimDX.Direct3D11.VertexShader
    Private _VswPNC_pH As SlimDX.Direct3D11.VertexShader
    Private _VswPNT_pH As SlimDX.Direct3D11.VertexShader
    Private _VswPNCT_pH As SlimDX.Direct3D11.VertexShader

    ' Pixel shader
    Private _PsPlainColor As SlimDX.Direct3D11.PixelShader

    ''' <summary>
    ''' If management is Nothing, the constructor sets InvalidManagement and stops, leaving the
    ''' context, every layout and every shader as Nothing.
    ''' </summary>
    Sub New(ByVal management As ShaderManagement)

        _LastError = EngineResultType.EngineResult.OK

        If management Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("PlainColorShaderWrapper.New: Invalid management.")
            Exit Sub
        End If

        ' The immediate context is the default target until a caller passes another context to
        ' Apply.
        Me._D3D11Context = management.D3D11Device.ImmediateContext

        ' Setup the vertex shaders.
        Me._VsP_pH = management.GetVertexShaderByName("VsP_pH")
        ' Each layout is requested by name together with the name of the static vertex shader it
        ' pairs with and the matching vertex format, one pair per format.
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
        Me._VswP_pH = management.GetVertexShaderByName("VswP_pH")
        Me._VswPC_pH = management.GetVertexShaderByName("VswPC_pH")
        Me._VswPN_pH = management.GetVertexShaderByName("VswPN_pH")
        Me._VswPT_pH = management.GetVertexShaderByName("VswPT_pH")
        Me._VswPNC_pH = management.GetVertexShaderByName("VswPNC_pH")
        Me._VswPNT_pH = management.GetVertexShaderByName("VswPNT_pH")
        Me._VswPNCT_pH = management.GetVertexShaderByName("VswPNCT_pH")

        ' Setup the pixel shader.
        Me._PsPlainColor = management.GetPixelShaderByName("PsPlainColor")

    End Sub

    ''' <summary>
    ''' This is the only way the class reports failure to code, and any later Apply overwrites it.
    ''' </summary>
    Public ReadOnly Property LastError() As EngineResultType.EngineResult
        Get
            Return Me._LastError
        End Get
    End Property

    ''' <summary>
    ''' A Nothing context sets InvalidContext and returns, leaving both the stored context and the
    ''' pipeline untouched. Otherwise the new context replaces the stored one for this call and for
    ''' later ones.
    ''' </summary>
    Public Sub Apply(context As SlimDX.Direct3D11.DeviceContext, ByVal layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)

        ' Sets the device context and applies the shaders
        ' according to the given layout.

        If context Is Nothing Then
            Me._LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("PlainColorShaderWrapper.Apply: Invalid context.")
            Exit Sub
        End If

        ' Set the device context.
        Me._D3D11Context = context

        ' Apply shaders.
        Me.Apply(layout, objToWorld)

    End Sub

    ''' <summary>
    ''' This overload reads the stored context directly, so it needs a context from a successful
    ''' constructor or from the other overload. With objToWorld False it binds the static shader,
    ''' and with True the world-transform one. Example: PositionNormal with objToWorld True binds
    ''' _PN and _VswPN_pH, then clears the geometry stage and binds _PsPlainColor.
    ''' </summary>
    Public Sub Apply(ByVal layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)

        ' Sets the shaders according to the given layout.

        Me._LastError = EngineResultType.EngineResult.OK

        If objToWorld = False Then

            ' Local to world transform.

            Select Case layout
                ' Seven formats are accepted, from PositionOnly up to
                ' PositionNormalColoredTextured, and any other value falls through to Case Else.
                Case VertexLayoutType.VertexLayout.PositionOnly
                    Me._D3D11Context.InputAssembler.InputLayout = Me._P
                    Me._D3D11Context.VertexShader.Set(Me._VsP_pH)
                Case VertexLayoutType.VertexLayout.PositionColored
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PC
                    Me._D3D11Context.VertexShader.Set(Me._VsPC_pH)
                Case VertexLayoutType.VertexLayout.PositionNormal
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PN
                    Me._D3D11Context.VertexShader.Set(Me._VsPN_pH)
                Case VertexLayoutType.VertexLayout.PositionTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PT
                    Me._D3D11Context.VertexShader.Set(Me._VsPT_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNC
                    Me._D3D11Context.VertexShader.Set(Me._VsPNC_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNT
                    Me._D3D11Context.VertexShader.Set(Me._VsPNT_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNCT
                    Me._D3D11Context.VertexShader.Set(Me._VsPNCT_pH)
                ' An unsupported layout clears the geometry and pixel stages and returns early.
                ' The input layout and vertex shader bound by an earlier call stay in place.
                Case Else
                    Me._D3D11Context.GeometryShader.Set(Nothing)
                    Me._D3D11Context.PixelShader.Set(Nothing)
                    Me._LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("PlainColorShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select

        Else

            ' Object to world transform.

            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionOnly
                    Me._D3D11Context.InputAssembler.InputLayout = Me._P
                    Me._D3D11Context.VertexShader.Set(Me._VswP_pH)
                Case VertexLayoutType.VertexLayout.PositionColored
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PC
                    Me._D3D11Context.VertexShader.Set(Me._VswPC_pH)
                Case VertexLayoutType.VertexLayout.PositionNormal
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PN
                    Me._D3D11Context.VertexShader.Set(Me._VswPN_pH)
                Case VertexLayoutType.VertexLayout.PositionTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PT
                    Me._D3D11Context.VertexShader.Set(Me._VswPT_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNC
                    Me._D3D11Context.VertexShader.Set(Me._VswPNC_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNT
                    Me._D3D11Context.VertexShader.Set(Me._VswPNT_pH)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNCT
                    Me._D3D11Context.VertexShader.Set(Me._VswPNCT_pH)
                Case Else
                    Me._D3D11Context.GeometryShader.Set(Nothing)
                    Me._D3D11Context.PixelShader.Set(Nothing)
                    Me._LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("PlainColorShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select

        End If

        ' Set geometry shader and pixel shader.
        Me._D3D11Context.GeometryShader.Set(Nothing)
        ' This line is reached only for a supported layout. The geometry stage was cleared just
        ' above so that a geometry shader left bound by another wrapper does not run between the
        ' vertex and pixel stages. No sampler is bound here.
        Me._D3D11Context.PixelShader.Set(Me._PsPlainColor)

    End Sub
End Class
