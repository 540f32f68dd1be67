' Compiles HLSL shaders and builds Direct3D 11 shader objects, input layouts and sampler states on
' demand, caching each by a string key so repeated requests return the same object. Each public
' Get method looks in its dictionary and, on a miss, calls a private Create method that compiles
' the source from the shader include helper and stores the result. Vertex shader creation also
' stores the input signature under the same key, so a vertex shader must be requested before any
' input layout that names it. Failures return Nothing and record a code in LastError, and Dispose
' releases every cached object.
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.D3DCompiler

Public Class ShaderManagement
    Inherits IsDisposable
    #Region "Private Members"
    ''' <summary>
    ''' Native device taken from the wrapper passed to the constructor; it stays Nothing when that
    ''' wrapper is Nothing.
    ''' </summary>
    Private _D3D11Device As Device
    ''' <summary>
    ''' Model suffix without the enum prefix, e.g. Model_4_1 becomes "4_1", which is appended to
    ''' "vs_", "ps_", "gs_" or "cs_" to form the compile profile such as "vs_4_1".
    ''' </summary>
    Private _ShaderModel As String
    Private _ShaderFlags As SlimDX.D3DCompiler.ShaderFlags
    ''' <summary>
    ''' Supplies shader source for a key and also serves as the include handler passed to every
    ''' compile call.
    ''' </summary>
    Private _ShaderInclude As ShaderInclude
    Private _Verbose As Boolean = False
    ' Shader Storage
    Private _DicVertexShader As New Dictionary(Of String, VertexShader)
    ''' <summary>
    ''' Input signatures keyed by the vertex shader key; CreateNewInputLayout looks a signature up
    ''' here by vertex shader name, not by layout key.
    ''' </summary>
    Private _DicInputSignature As New Dictionary(Of String, ShaderSignature)
    Private _DicInputLayout As New Dictionary(Of String, InputLayout)
    Private _DicPixelShader As New Dictionary(Of String, PixelShader)
    Private _DicGeometryShader As New Dictionary(Of String, GeometryShader)
    Private _DicComputeShader As New Dictionary(Of String, ComputeShader)
    Private _DicSamplerState As New Dictionary(Of String, SamplerState)
    ''' <summary>
    ''' Holds the outcome of the latest Get call; each Get resets it to OK, so read it right after
    ''' the call of interest.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK
    #End Region

    #Region "Public Enum(s)"
    Public Enum ShaderModel
        Model_3_0
        Model_4_0
        Model_4_1
        Model_5_0
    End Enum
    #End Region

    #Region "Public Constructor(s)"
    ''' <param name="flags">Shader compile flags.</param>
    ''' <param name="shaderModel">Model 3.0, 4.0, 4.1 or 5.0</param>
    Sub New(ByVal dX11Device As DX11Device, ByVal flags As SlimDX.D3DCompiler.ShaderFlags, ByVal shaderModel As ShaderModel, Optional ByVal verbose As Boolean = False)
        ' With a Nothing device only LastError is set, so the model, flags and include helper stay
        ' unset and later creation attempts fail inside their Try blocks.
        If (dX11Device IsNot Nothing) Then
            Me._D3D11Device = dX11Device.D3D11Device
            Me._ShaderModel = Replace(shaderModel.ToString, "Model_", "")
            Me._ShaderFlags = flags
            ' Built from the executing assembly, so shader sources and includes are resolved
            ' against this assembly.
            Me._ShaderInclude = New ShaderInclude(System.Reflection.Assembly.GetExecutingAssembly)
            Me._Verbose = verbose
            If Me._Verbose Then
                Console.WriteLine("ShaderManagement: Using Flags: " & Me._ShaderFlags.ToString)
                Console.WriteLine("ShaderManagement: Using Model: " & Me._ShaderModel)
            End If
        Else
            Me._LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("ShaderManagement.New: Invalid device.")
        End If
    End Sub

    #End Region

    #Region "Public Property(s)"
    Public Property Verbose As Boolean
        Get
            Return Me._Verbose
        End Get

        Set(ByVal Value As Boolean)
            Me._Verbose = Value
        End Set
    End Property

    Public ReadOnly Property D3D11Device As SlimDX.Direct3D11.Device
        Get
            Return Me._D3D11Device
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the enum from the stored suffix, e.g. "5_0" parses back as Model_5_0; when
    ''' construction was skipped for a Nothing device the suffix is Nothing and Model_3_0 is
    ''' reported.
    ''' </summary>
    Public ReadOnly Property CompilerShaderModel As ShaderModel
        Get
            If Me._ShaderModel Is Nothing Then
                Return ShaderModel.Model_3_0
            End If
            Return CType([Enum].Parse(GetType(ShaderModel), "Model_" & Me._ShaderModel), ShaderModel)
        End Get
    End Property

    Public ReadOnly Property CompilerShaderFlags As SlimDX.D3DCompiler.ShaderFlags
        Get
            Return Me._ShaderFlags
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return Me._LastError
        End Get
    End Property
    #End Region

    #Region "Public Method(s)"
    ''' <summary>
    ''' Returns the cached shader for name, or compiles and caches it on the first request; on
    ''' failure it returns Nothing with LastError set to VertexShaderCreationFailed, and because
    ''' nothing is cached the next call tries again.
    ''' </summary>
    Public Function GetVertexShaderByName(ByVal name As String) As VertexShader
        Dim pVertexShader As VertexShader = Nothing
        Me._LastError = EngineResultType.EngineResult.OK
        If Me._DicVertexShader.TryGetValue(name, pVertexShader) Then
            Return pVertexShader
        End If
        Return Me.CreateNewVertexShader(name)
    End Function

    ''' <summary>
    ''' The cache is keyed by name alone, so once a layout exists, later calls with that name return
    ''' it whatever vertexShaderName or layout they pass.
    ''' </summary>
    Public Function GetInputLayoutByName(ByVal name As String, ByVal vertexShaderName As String, ByVal layout As VertexLayoutType.VertexLayout) As InputLayout
        Dim pInputLayout As InputLayout = Nothing
        Me._LastError = EngineResultType.EngineResult.OK
        If Me._DicInputLayout.TryGetValue(name, pInputLayout) Then
            Return pInputLayout
        End If
        Return Me.CreateNewInputLayout(name, vertexShaderName, layout)
    End Function

    Public Function GetPixelShaderByName(ByVal name As String) As PixelShader
        Dim pPixelShader As PixelShader = Nothing
        Me._LastError = EngineResultType.EngineResult.OK
        If Me._DicPixelShader.TryGetValue(name, pPixelShader) Then
            Return pPixelShader
        End If
        Return Me.CreateNewPixelShader(name)
    End Function

    Public Function GetGeometryShaderByName(ByVal name As String) As GeometryShader
        Dim pGeometryShader As GeometryShader = Nothing
        Me._LastError = EngineResultType.EngineResult.OK
        If Me._DicGeometryShader.TryGetValue(name, pGeometryShader) Then
            Return pGeometryShader
        End If
        Return Me.CreateNewGeometryShader(name)
    End Function

    Public Function GetComputeShaderByName(ByVal name As String) As ComputeShader
        Dim pComputeShader As ComputeShader = Nothing
        Me._LastError = EngineResultType.EngineResult.OK
        If Me._DicComputeShader.TryGetValue(name, pComputeShader) Then
            Return pComputeShader
        End If
        Return Me.CreateNewComputeShader(name)
    End Function

    ''' <summary>
    ''' The description is only used when name is not yet cached; a later call with the same name
    ''' but a different description still returns the first sampler state.
    ''' </summary>
    Public Function GetSamplerStateByName(ByVal name As String, ByVal description As SamplerDescription) As SamplerState
        Dim pSamplerState As SamplerState = Nothing
        Me._LastError = EngineResultType.EngineResult.OK
        If Me._DicSamplerState.TryGetValue(name, pSamplerState) Then
            Return pSamplerState
        End If
        Return Me.CreateNewSamplerState(name, description)
    End Function
    #End Region

    #Region "Private Method(s)"
    ''' <summary>
    ''' Compiles the entry point "VShader" from the source for key, creates the shader, and records
    ''' both it and its input signature under key.
    ''' </summary>
    Private Function CreateNewVertexShader(ByVal key As String) As VertexShader
        Dim pNewVS As VertexShader = Nothing
        Dim pCompiledShader As ShaderBytecode = Nothing
        Try
            ' Any failure here, whether loading the source, compiling or creating the shader, is
            ' caught below and turns into a Nothing result.
            pCompiledShader = ShaderBytecode.Compile(Me._ShaderInclude.GetShaderFromResource(key), "VShader", "vs_" & Me._ShaderModel, Me._ShaderFlags, EffectFlags.None, Nothing, Me._ShaderInclude)
            pNewVS = New VertexShader(Me._D3D11Device, pCompiledShader)
            ' The signature is extracted before the Finally block disposes the bytecode, since the
            ' bytecode is not available afterwards.
            Dim pInputSignature As SlimDX.D3DCompiler.ShaderSignature = SlimDX.D3DCompiler.ShaderSignature.GetInputSignature(pCompiledShader)
            ' Add cannot meet a duplicate through the public path, because callers reach this only
            ' after a cache miss for key.
            Me._DicVertexShader.Add(key, pNewVS)
            Me._DicInputSignature.Add(key, pInputSignature)

        Catch ex As Exception
            Me._LastError = EngineResultType.EngineResult.VertexShaderCreationFailed
            Console.WriteLine("ShaderManagement: Error: " & key & " - " & ex.Message)
            Return Nothing
        Finally
            ' The bytecode is released on both success and failure; the shader object keeps what
            ' it needs from it.
            If (pCompiledShader IsNot Nothing) Then
                pCompiledShader.Dispose()
            End If
        End Try
        If Me._Verbose Then
            Console.WriteLine("ShaderManagement: New VertexShader: " & key)
        End If
        Return pNewVS
    End Function

    ''' <summary>
    ''' Same steps as the vertex shader path with entry point "PShader" and a "ps_" profile; no
    ''' signature is kept.
    ''' </summary>
    Private Function CreateNewPixelShader(ByVal key As String) As PixelShader
        Dim pNewPS As PixelShader = Nothing
        Dim pCompiledShader As ShaderBytecode = Nothing
        Try
            pCompiledShader = ShaderBytecode.Compile(Me._ShaderInclude.GetShaderFromResource(key), "PShader", "ps_" & Me._ShaderModel, Me._ShaderFlags, EffectFlags.None, Nothing, Me._ShaderInclude)
            pNewPS = New PixelShader(Me._D3D11Device, pCompiledShader)
            Me._DicPixelShader.Add(key, pNewPS)

        Catch ex As Exception
            Me._LastError = EngineResultType.EngineResult.PixelShaderCreationFailed
            Console.WriteLine("ShaderManagement: Error: " & key & " - " & ex.Message)
            Return Nothing
        Finally
            If (pCompiledShader IsNot Nothing) Then
                pCompiledShader.Dispose()
            End If
        End Try
        If Me._Verbose Then
            Console.WriteLine("ShaderManagement: New PixelShader: " & key)
        End If
        Return pNewPS
    End Function

    ''' <summary>
    ''' Same steps with entry point "GShader" and a "gs_" profile.
    ''' </summary>
    Private Function CreateNewGeometryShader(ByVal key As String) As GeometryShader
        Dim pNewGS As GeometryShader = Nothing
        Dim pCompiledShader As ShaderBytecode = Nothing
        Try
            pCompiledShader = ShaderBytecode.Compile(Me._ShaderInclude.GetShaderFromResource(key), "GShader", "gs_" & Me._ShaderModel, Me._ShaderFlags, EffectFlags.None, Nothing, Me._ShaderInclude)
            pNewGS = New GeometryShader(Me._D3D11Device, pCompiledShader)
            Me._DicGeometryShader.Add(key, pNewGS)

        Catch ex As Exception
            Me._LastError = EngineResultType.EngineResult.GeometryShaderCreationFailed
            Console.WriteLine("ShaderManagement: Error: " & key & " - " & ex.Message)
            Return Nothing
        Finally
            If (pCompiledShader IsNot Nothing) Then
                pCompiledShader.Dispose()
            End If
        End Try
        If Me._Verbose Then
            Console.WriteLine("ShaderManagement: New GeometryShader: " & key)
        End If
        Return pNewGS
    End Function

    ''' <summary>
    ''' Same steps with entry point "CShader" and a "cs_" profile.
    ''' </summary>
    Private Function CreateNewComputeShader(ByVal key As String) As ComputeShader
        Dim pNewCS As ComputeShader = Nothing
        Dim pCompiledShader As ShaderBytecode = Nothing
        Try
            pCompiledShader = ShaderBytecode.Compile(Me._ShaderInclude.GetShaderFromResource(key), "CShader", "cs_" & Me._ShaderModel, Me._ShaderFlags, EffectFlags.None, Nothing, Me._ShaderInclude)
            pNewCS = New ComputeShader(Me._D3D11Device, pCompiledShader)
            Me._DicComputeShader.Add(key, pNewCS)

        Catch ex As Exception
            Me._LastError = EngineResultType.EngineResult.ComputeShaderCreationFailed
            Console.WriteLine("ShaderManagement: Error: " & key & " - " & ex.Message)
            Return Nothing
        Finally
            If (pCompiledShader IsNot Nothing) Then
                pCompiledShader.Dispose()
            End If
        End Try
        If Me._Verbose Then
            Console.WriteLine("ShaderManagement: New ComputeShader: " & key)
        End If
        Return pNewCS
    End Function

    ''' <summary>
    ''' Matches the vertex element description for layout against the input signature stored for
    ''' vShaderName; the layout itself is cached under key.
    ''' </summary>
    Private Function CreateNewInputLayout(ByVal key As String, ByVal vShaderName As String, ByVal layout As VertexLayoutType.VertexLayout) As InputLayout
        ' Nothing here means the layout type has no element description, which is reported as
        ' UnsupportedLayout before any signature lookup.
        Dim pLayoutDescription As InputElement() = CustomVertex.GetInputElements(layout)
        Dim pInputSignature As ShaderSignature = Nothing
        If pLayoutDescription Is Nothing Then
            Me._LastError = EngineResultType.EngineResult.UnsupportedLayout
            Console.WriteLine("ShaderManagement: Error: Unsupported layout.")
            Return Nothing
        End If
        ' The signature exists only if GetVertexShaderByName succeeded earlier for vShaderName,
        ' e.g. requesting layout "Basic" with shader "Simple" fails with "Signature Simple not
        ' found" until "Simple" has been compiled.
        If Me._DicInputSignature.TryGetValue(vShaderName, pInputSignature) Then
            Dim pNewInputLayout As InputLayout
            Try
                pNewInputLayout = New InputLayout(Me._D3D11Device, pInputSignature, pLayoutDescription)
            Catch ex As Exception
                ' A thrown error is folded into the Nothing check below, so both failure kinds end
                ' with InputLayoutCreationFailed.
                pNewInputLayout = Nothing
                Console.WriteLine("ShaderManagement: Error: " & key & " - " & ex.Message)
            End Try
            If pNewInputLayout Is Nothing Then
                Me._LastError = EngineResultType.EngineResult.InputLayoutCreationFailed
                Console.WriteLine("ShaderManagement: Error: Failed to create InputLayout " & key & ".")
                Return Nothing
            End If
            Me._DicInputLayout.Add(key, pNewInputLayout)
            If Me._Verbose Then
                Console.WriteLine("ShaderManagement: New InputLayout: " & key)
            End If
            Return pNewInputLayout
        End If
        Me._LastError = EngineResultType.EngineResult.InputLayoutCreationFailed
        Console.WriteLine("ShaderManagement: Error: Signature " & vShaderName & " not found")
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the state from the description and caches it; on failure nothing is stored, so a
    ''' later call with the same key tries again.
    ''' </summary>
    Private Function CreateNewSamplerState(ByVal key As String, ByVal description As SamplerDescription) As SamplerState
        Dim pNewSs As SamplerState = Nothing
        Try
            pNewSs = SamplerState.FromDescription(Me._D3D11Device, description)
            Me._DicSamplerState.Add(key, pNewSs)

        Catch ex As Exception
            Me._LastError = EngineResultType.EngineResult.SamplerStateCreationFailed
            Console.WriteLine("ShaderManagement: Error: " & key & " - " & ex.Message)
            Return Nothing
        End Try
        If Me._Verbose Then
            Console.WriteLine("ShaderManagement: New SamplerState: " & key)
        End If
        Return pNewSs
    End Function

    ''' <summary>
    ''' Only a managed Dispose call, disposing True, releases the cached objects, and the disposed
    ''' check stops a second call from releasing them twice.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                ' Clear Vertex Shader
                For Each vsValue As KeyValuePair(Of String, VertexShader) In Me._DicVertexShader
                    If vsValue.Value IsNot Nothing Then
                        vsValue.Value.Dispose()
                    End If
                Next
                ' Clear Pixel Shader
                For Each psValue As KeyValuePair(Of String, PixelShader) In Me._DicPixelShader
                    If psValue.Value IsNot Nothing Then
                        psValue.Value.Dispose()
                    End If
                Next
                ' Clear Geometry Shader
                For Each gsValue As KeyValuePair(Of String, GeometryShader) In Me._DicGeometryShader
                    If gsValue.Value IsNot Nothing Then
                        gsValue.Value.Dispose()
                    End If
                Next
                ' Clear Compute Shader
                For Each csValue As KeyValuePair(Of String, ComputeShader) In Me._DicComputeShader
                    If csValue.Value IsNot Nothing Then
                        csValue.Value.Dispose()
                    End If
                Next
                ' InputLayout and InputSignature Clear
                For Each layoutValue As KeyValuePair(Of String, InputLayout) In Me._DicInputLayout
                    If layoutValue.Value IsNot Nothing Then
                        layoutValue.Value.Dispose()
                    End If
                Next
                ' Signatures were created alongside the vertex shaders and are released here
                ' separately, since they live in their own dictionary.
                For Each inputValue As KeyValuePair(Of String, ShaderSignature) In Me._DicInputSignature
                    If inputValue.Value IsNot Nothing Then
                        inputValue.Value.Dispose()
                    End If
                Next
                ' Clear Sampler State
                For Each ssValue As KeyValuePair(Of String, SamplerState) In Me._DicSamplerState
                    If ssValue.Value IsNot Nothing Then
                        ssValue.Value.Dispose()
                    End If
                Next
            End If
        End If
        ' The base class is always called, whether or not this instance had already been disposed.
        MyBase.Dispose(disposing)
    End Sub
    #End Region
End Class
