' Selects and binds the vertex input layout, vertex shader and Lambert colour pixel shader for a
' diffuse-coloured draw on a Direct3D 11 device context. The constructor fetches every shader and
' layout once by name from a ShaderManagement. Each Apply call then only switches pipeline state
' according to the vertex layout and the objToWorld flag. Apply must run after construction and
' before the draw it should affect, and errors are reported through LastError and the console
' instead of exceptions.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class DiffuseColorShaderWrapper
	Private _D3D11Context As Direct3D11.DeviceContext
	''' <summary>
	''' Set by the constructor and Apply, and reset to OK at the start of each parameterless Apply,
	''' so after an Apply it reflects only that call.
	''' </summary>
	Private _LastError As EngineResult = EngineResult.OK

	''' <summary>
	''' One input layout per supported vertex format; each is shared by the plain and the Vsw vertex
	''' shader of that format.
	''' </summary>
	Private _PN As InputLayout
	Private _PNC As InputLayout
	Private _PNT As InputLayout
	Private _PNCT As InputLayout
	Private _VsPN_pHnW As VertexShader
	Private _VsPNC_pHnW As VertexShader
	Private _VsPNT_pHnW As VertexShader
	Private _VsPNCT_pHnW As VertexShader
	Private _VswPN_pHnW As VertexShader
	Private _VswPNC_pHnW As VertexShader
	Private _VswPNT_pHnW As VertexShader
	Private _VswPNCT_pHnW As VertexShader
	Private _PsLambertColor As PixelShader

	Public ReadOnly Property LastError As EngineResult
		Get
			Return _LastError
		End Get
	End Property

	''' <summary>
	''' On a null manager the method returns early, leaving every shader, layout and the context as
	''' Nothing with LastError set to InvalidManagement.
	''' </summary>
	Public Sub New(management As ShaderManagement)
		If management Is Nothing Then
			_LastError = EngineResult.InvalidManagement
			Console.WriteLine("DiffuseColorShaderWrapper.New: Invalid management.")
			Return
		End If
		_D3D11Context = management.D3D11Device.ImmediateContext
		_VsPN_pHnW = management.GetVertexShaderByName("VsPN_pHnW")
		' Each layout is built against the signature of the non-w shader of the same format, and
		' Apply also pairs it with the Vsw shader, so both shaders must take the same vertex
		' input.
		_PN = management.GetInputLayoutByName("PN", "VsPN_pHnW", VertexLayout.PositionNormal)
		_VsPNC_pHnW = management.GetVertexShaderByName("VsPNC_pHnW")
		_PNC = management.GetInputLayoutByName("PNC", "VsPNC_pHnW", VertexLayout.PositionNormalColored)
		_VsPNT_pHnW = management.GetVertexShaderByName("VsPNT_pHnW")
		_PNT = management.GetInputLayoutByName("PNT", "VsPNT_pHnW", VertexLayout.PositionNormalTextured)
		_VsPNCT_pHnW = management.GetVertexShaderByName("VsPNCT_pHnW")
		_PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pHnW", VertexLayout.PositionNormalColoredTextured)
		_VswPN_pHnW = management.GetVertexShaderByName("VswPN_pHnW")
		_VswPNC_pHnW = management.GetVertexShaderByName("VswPNC_pHnW")
		_VswPNT_pHnW = management.GetVertexShaderByName("VswPNT_pHnW")
		_VswPNCT_pHnW = management.GetVertexShaderByName("VswPNCT_pHnW")
		_PsLambertColor = management.GetPixelShaderByName("PsLambertColor")
	End Sub

	''' <summary>
	''' Stores the given context, so later calls to the parameterless overload also target it; a
	''' null context keeps the stored one and sets LastError to InvalidContext.
	''' </summary>
	Public Sub Apply(context As Direct3D11.DeviceContext, layout As VertexLayout, objToWorld As Boolean)
		If context Is Nothing Then
			_LastError = EngineResult.InvalidContext
			Console.WriteLine("DiffuseColorShaderWrapper.Apply: Invalid context.")
			Return
		End If
		_D3D11Context = context
		Apply(layout, objToWorld)
	End Sub
	Public Sub Apply(layout As VertexLayout, objToWorld As Boolean)
		_LastError = EngineResult.OK

		' objToWorld picks between the Vs and Vsw shader sets, while the input layout is the same
		' in both branches, e.g. PositionNormalTextured binds _PNT either way.
		If Not objToWorld Then
			Select Case layout
				Case VertexLayout.PositionNormal
					_D3D11Context.InputAssembler.InputLayout = _PN
					_D3D11Context.VertexShader.Set(_VsPN_pHnW)
				Case VertexLayout.PositionNormalColored
					_D3D11Context.InputAssembler.InputLayout = _PNC
					_D3D11Context.VertexShader.Set(_VsPNC_pHnW)
				Case VertexLayout.PositionNormalTextured
					_D3D11Context.InputAssembler.InputLayout = _PNT
					_D3D11Context.VertexShader.Set(_VsPNT_pHnW)
				Case VertexLayout.PositionNormalColoredTextured
					_D3D11Context.InputAssembler.InputLayout = _PNCT
					_D3D11Context.VertexShader.Set(_VsPNCT_pHnW)
				' Any other layout, such as PositionOnly, unbinds the geometry and pixel shaders
				' and returns, leaving the previously bound input layout and vertex shader in
				' place.
				Case Else
					_D3D11Context.GeometryShader.Set(Nothing)
					_D3D11Context.PixelShader.Set(Nothing)
					_LastError = EngineResult.UnsupportedLayout
					Console.WriteLine("DiffuseColorShaderWrapper.Apply: Unsupported layout.")
					Return
			End Select
		Else
			Select Case layout
				Case VertexLayout.PositionNormal
					_D3D11Context.InputAssembler.InputLayout = _PN
					_D3D11Context.VertexShader.Set(_VswPN_pHnW)
				Case VertexLayout.PositionNormalColored
					_D3D11Context.InputAssembler.InputLayout = _PNC
					_D3D11Context.VertexShader.Set(_VswPNC_pHnW)
				Case VertexLayout.PositionNormalTextured
					_D3D11Context.InputAssembler.InputLayout = _PNT
					_D3D11Context.VertexShader.Set(_VswPNT_pHnW)
				Case VertexLayout.PositionNormalColoredTextured
					_D3D11Context.InputAssembler.InputLayout = _PNCT
					_D3D11Context.VertexShader.Set(_VswPNCT_pHnW)
				Case Else
					_D3D11Context.GeometryShader.Set(Nothing)
					_D3D11Context.PixelShader.Set(Nothing)
					_LastError = EngineResult.UnsupportedLayout
					Console.WriteLine("DiffuseColorShaderWrapper.Apply: Unsupported layout.")
					Return
			End Select
		End If
		' Reached only for a supported layout: the geometry stage is cleared so a shader bound by
		' an earlier effect does not run, and the Lambert pixel shader completes the pipeline.
		_D3D11Context.GeometryShader.Set(Nothing)
		_D3D11Context.PixelShader.Set(_PsLambertColor)
	End Sub
End Class
