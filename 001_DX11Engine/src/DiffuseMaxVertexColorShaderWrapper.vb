' Binds pipeline state for a Lambert pass using the PsLambertMaxVertexColor pixel shader,
' accepting only vertex formats that carry a colour. The constructor resolves the two input
' layouts, four vertex shaders and the pixel shader by name once. Apply then switches the input
' layout and vertex shader by layout and objToWorld before setting the pixel shader. Failures are
' reported through LastError and the console rather than thrown.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class DiffuseMaxVertexColorShaderWrapper
	Private _D3D11Context As Direct3D11.DeviceContext
	Private _LastError As EngineResult = EngineResult.OK

	Private _PNC As InputLayout
	Private _PNCT As InputLayout
	Private _VsPNC_pHnWc As VertexShader
	Private _VsPNCT_pHnWc As VertexShader
	Private _VswPNC_pHnWc As VertexShader
	Private _VswPNCT_pHnWc As VertexShader
	Private _PsLambertMaxVertexColor As PixelShader

	Public ReadOnly Property LastError As EngineResult
		Get
			Return _LastError
		End Get
	End Property

	''' <summary>
	''' A null manager returns early with LastError set to InvalidManagement and every resource
	''' field left as Nothing.
	''' </summary>
	Public Sub New(management As ShaderManagement)
		If management Is Nothing Then
			_LastError = EngineResult.InvalidManagement
			Console.WriteLine("DiffuseMaxVertexColorShaderWrapper.New: Invalid management.")
			Return
		End If
		_D3D11Context = management.D3D11Device.ImmediateContext
		_VsPNC_pHnWc = management.GetVertexShaderByName("VsPNC_pHnWc")
		' The PNC and PNCT layouts are built against the non-w shaders' signatures and reused with
		' the Vsw shaders in Apply, so each pair must share its vertex input.
		_PNC = management.GetInputLayoutByName("PNC", "VsPNC_pHnWc", VertexLayout.PositionNormalColored)
		_VsPNCT_pHnWc = management.GetVertexShaderByName("VsPNCT_pHnWc")
		_PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pHnWc", VertexLayout.PositionNormalColoredTextured)
		_VswPNC_pHnWc = management.GetVertexShaderByName("VswPNC_pHnWc")
		_VswPNCT_pHnWc = management.GetVertexShaderByName("VswPNCT_pHnWc")
		_PsLambertMaxVertexColor = management.GetPixelShaderByName("PsLambertMaxVertexColor")
	End Sub

	''' <summary>
	''' Keeps the supplied context for later parameterless Apply calls; a null one is rejected
	''' without touching the stored context.
	''' </summary>
	Public Sub Apply(context As Direct3D11.DeviceContext, layout As VertexLayout, objToWorld As Boolean)
		If context Is Nothing Then
			_LastError = EngineResult.InvalidContext
			Console.WriteLine("DiffuseMaxVertexColorShaderWrapper.Apply: Invalid context.")
			Return
		End If
		_D3D11Context = context
		Apply(layout, objToWorld)
	End Sub
	Public Sub Apply(layout As VertexLayout, objToWorld As Boolean)
		_LastError = EngineResult.OK

		' Only PositionNormalColored and PositionNormalColoredTextured are accepted in either
		' branch; PositionNormal, for instance, falls into Case Else.
		If Not objToWorld Then
			Select Case layout
				Case VertexLayout.PositionNormalColored
					_D3D11Context.InputAssembler.InputLayout = _PNC
					_D3D11Context.VertexShader.Set(_VsPNC_pHnWc)
				Case VertexLayout.PositionNormalColoredTextured
					_D3D11Context.InputAssembler.InputLayout = _PNCT
					_D3D11Context.VertexShader.Set(_VsPNCT_pHnWc)
				' On an unsupported layout the geometry and pixel shaders are unbound, the input
				' layout and vertex shader keep their earlier values, and the pixel shader below
				' is never set.
				Case Else
					_D3D11Context.GeometryShader.Set(Nothing)
					_D3D11Context.PixelShader.Set(Nothing)
					_LastError = EngineResult.UnsupportedLayout
					Console.WriteLine("DiffuseMaxVertexColorShaderWrapper.Apply: Unsupported layout.")
					Return
			End Select
		Else
			Select Case layout
				Case VertexLayout.PositionNormalColored
					_D3D11Context.InputAssembler.InputLayout = _PNC
					_D3D11Context.VertexShader.Set(_VswPNC_pHnWc)
				Case VertexLayout.PositionNormalColoredTextured
					_D3D11Context.InputAssembler.InputLayout = _PNCT
					_D3D11Context.VertexShader.Set(_VswPNCT_pHnWc)
				Case Else
					_D3D11Context.GeometryShader.Set(Nothing)
					_D3D11Context.PixelShader.Set(Nothing)
					_LastError = EngineResult.UnsupportedLayout
					Console.WriteLine("DiffuseMaxVertexColorShaderWrapper.Apply: Unsupported layout.")
					Return
			End Select
		End If
		' Clearing the geometry shader keeps one left bound by another effect out of this pass.
		_D3D11Context.GeometryShader.Set(Nothing)
		_D3D11Context.PixelShader.Set(_PsLambertMaxVertexColor)
	End Sub
End Class
