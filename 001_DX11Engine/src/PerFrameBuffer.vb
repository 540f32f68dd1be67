' Keeps per-frame shader constants (view-projection matrix, light colour and direction, ambient
' intensity, eye position and a frame value) in a CPU-side structure and copies it into a Direct3D
' 11 constant buffer. Property setters change the structure and mark it dirty. The parameterless
' Update uploads only when the data is dirty, while the other Update overloads set their values
' and upload at once. Apply binds the buffer to slot 0 of the vertex, geometry and pixel stages,
' then uploads the current data. Failures go to LastError and the console instead of raising
' exceptions.
Imports SlimDX.Direct3D11
Imports SlimDX

Public Class PerFrameBuffer
    Inherits IsDisposable
    '-----------------------------------------------------------------------------
    ' Class variables
    Private _D3D11Context As DeviceContext
    Private _CBuffer As Buffer
    Private _CBufferSize As Integer
    Private _CBufferData As CBufferStructure
    ''' <summary>
    ''' Dirty flag: every property setter sets it, Update() reads it, and UpdateCBuffer clears it
    ''' after each upload attempt.
    ''' </summary>
    Private _DataSetFlag As Boolean = False
    Private _LastError As EngineResult = EngineResult.OK
    ''' <summary>
    ''' Concrete buffer data structure
    ''' </summary>
    <System.Runtime.InteropServices.StructLayoutAttribute _
        (System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)> _
    Private Structure CBufferStructure
        ''' <summary>
        ''' Field order and Pack 1 must match the shader's constant buffer: 64 bytes of matrix, 16
        ''' of colour, then two pairs of Vector3 plus Single that each fill one 16-byte register,
        ''' 112 bytes in all.
        ''' </summary>
        Public ViewProj As Matrix
        Public LightColor As Color4
        Public DirToLight As Vector3
        Public AmbientIntensity As Single
        Public EyePosition As Vector3
        Public Frame As Single
    End Structure
    '-----------------------------------------------------------------------------
    ' Properties
    Public Property LightColor() As Color4
        Get
            Return _CBufferData.LightColor
        End Get
        Set(ByVal value As Color4)
            _CBufferData.LightColor = value
            _DataSetFlag = True
        End Set
    End Property
    Public Property DirToLight() As Vector3
        Get
            Return _CBufferData.DirToLight
        End Get
        Set(ByVal value As Vector3)
            _CBufferData.DirToLight = value
            _DataSetFlag = True
        End Set
    End Property
    Public Property AmbientIntensity() As Single
        Get
            Return _CBufferData.AmbientIntensity
        End Get
        Set(ByVal value As Single)
            _CBufferData.AmbientIntensity = value
            _DataSetFlag = True
        End Set
    End Property
    Public Property EyePosition() As Vector3
        Get
            Return _CBufferData.EyePosition
        End Get
        Set(ByVal value As Vector3)
            _CBufferData.EyePosition = value
            _DataSetFlag = True
        End Set
    End Property
    Public Property ViewProjection() As Matrix
        Get
            Return _CBufferData.ViewProj
        End Get
        Set(ByVal value As Matrix)
            _CBufferData.ViewProj = value
            _DataSetFlag = True
        End Set
    End Property
    Public ReadOnly Property LastError As EngineResult
        Get
            Return _LastError
        End Get
    End Property
    '-----------------------------------------------------------------------------
    ' Constructor 
    Public Sub New(dX11Device As DX11Device)
        If dX11Device Is Nothing Then
            _LastError = EngineResult.InvalidDevice
            Console.WriteLine("PerFrameBuffer.New: Invalid device.")
        Else
            _D3D11Context = dX11Device.D3D11Device.ImmediateContext

            ' Setup buffer structure with min 16 multiple
            _CBufferSize = Runtime.InteropServices.Marshal.SizeOf(Of CBufferStructure)()
            ' Constant buffer sizes must be a multiple of 16 bytes, and this structure is 112. A
            ' new field needs padding to keep the size a multiple of 16.
            Debug.Assert((_CBufferSize Mod 16) = 0, "CONSTANT BUFFFER SIZE ERROR")
            ' Default usage with no CPU access, so the contents are changed through
            ' UpdateSubresource rather than by mapping.
            Dim BufferDesc As New BufferDescription With { _
                .SizeInBytes = _CBufferSize,
                .Usage = ResourceUsage.Default,
                .CpuAccessFlags = CpuAccessFlags.None,
                .BindFlags = BindFlags.ConstantBuffer
              }
            ' Create the constant buffer resource
            Try
                _CBuffer = New Buffer(dX11Device.D3D11Device, BufferDesc)
            Catch ex As Exception
                ' Dispose, report, & return
                If _CBuffer IsNot Nothing Then
                    _CBuffer.Dispose()
                    _CBuffer = Nothing
                End If
                ' Returning here skips the defaults below, so the structure stays zeroed.
                _LastError = EngineResult.BufferCreationFailed
                Console.WriteLine("PerFrameBuffer.New: Error: " & ex.ToString())
                Return
            End Try
            ' Initialize constant buffer data structure
            _CBufferData.ViewProj = Matrix.Identity
            ' Defaults are an identity view-projection, a grey light, a direction to light of
            ' straight up (+Y) and ambient 0.4; EyePosition and Frame stay zero. Nothing is
            ' uploaded until Apply or an Update call.
            _CBufferData.LightColor = CType(New Vector3(0.7F, 0.7F, 0.7F), Color4)
            _CBufferData.DirToLight = New Vector3(0.0F, 1.0F, 0.0F)
            _CBufferData.AmbientIntensity = 0.4F
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' Public class methods
    Public Sub Apply(context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResult.InvalidContext
            Console.WriteLine("PerFrameBuffer.Apply: Invalid context.")
        Else
            ' Replaces the cached context for this upload and later ones.
            _D3D11Context = context
            Apply()
        End If
    End Sub
    Public Sub Apply()
        ' Verify valid context and buffer
        If _CBuffer Is Nothing Then
            _LastError = EngineResult.InvalidBuffer
            Console.WriteLine("PerFrameBuffer.Apply: Invalid buffer.")
        Else
            ' Apply buffer to VS, GS & PS pipeline stages at slot 0
            _D3D11Context.VertexShader.SetConstantBuffer(_CBuffer, 0)
            ' The same buffer sits at slot 0 in the vertex, geometry and pixel stages, so shaders
            ' in all three read it from register b0.
            _D3D11Context.GeometryShader.SetConstantBuffer(_CBuffer, 0)
            _D3D11Context.PixelShader.SetConstantBuffer(_CBuffer, 0)
            ' Update buffer in case we have not yet done so
            UpdateCBuffer()
        End If
    End Sub
    Public Sub Update()
        ' Uploads only if a property changed since the last upload attempt; otherwise nothing is
        ' sent.
        If _DataSetFlag Then
            _LastError = EngineResult.OK
            UpdateCBuffer()
        End If
    End Sub
    Public Sub Update(viewProj As Matrix)
        ' These overloads write their arguments straight into the structure and upload without
        ' checking the dirty flag, which also sends any pending property changes.
        _CBufferData.ViewProj = viewProj
        _LastError = EngineResult.OK
        UpdateCBuffer()
    End Sub
    Public Sub Update(viewProj As Matrix, toLight As Vector3)
        _CBufferData.ViewProj = viewProj
        _CBufferData.DirToLight = toLight
        _LastError = EngineResult.OK
        UpdateCBuffer()
    End Sub
    Public Sub Update(viewProj As Matrix, toLight As Vector3, eyePos As Vector3)
        _CBufferData.ViewProj = viewProj
        _CBufferData.DirToLight = toLight
        _CBufferData.EyePosition = eyePos
        _LastError = EngineResult.OK
        UpdateCBuffer()
    End Sub
    '-----------------------------------------------------------------------------
    ' Private class methods
    Private Sub UpdateCBuffer()
        ' Validate the buffer & Data
        If _CBuffer Is Nothing Or _D3D11Context Is Nothing Then
            _LastError = EngineResult.InvalidBufferOrContext
            Console.WriteLine("PerFrameBuffer.UpdateCBuffer: Invalid buffer or context.")
            Return
        End If
        ' Create stream containing data & push to buffer
        Dim Stream As DataStream = Nothing
        Try
            ' The whole structure is written, so each upload replaces the full buffer contents
            ' whichever field changed.
            Stream = New DataStream(_CBufferSize, True, True)
            Stream.Position = 0
            Stream.Write(Of CBufferStructure)(_CBufferData)
            Stream.Position = 0
            ' Subresource 0 with row and slice pitch 0 copies the stream into the whole buffer.
            ' The stream was rewound first, so the copy starts at ViewProj.
            _D3D11Context.UpdateSubresource(New DataBox(0, 0, Stream), _CBuffer, 0)
            Stream.Close()
        Catch ex As Exception
            _LastError = EngineResult.BufferUpdateFailed
            Console.WriteLine("PerFrameBuffer.UpdateCBuffer: Error: " & ex.ToString())
        Finally
            If Stream IsNot Nothing Then Stream.Dispose()
        End Try
        ' Cleared after the Try block, so a failed upload is not retried by Update() until a
        ' property is set again.
        _DataSetFlag = False
    End Sub
    '-----------------------------------------------------------------------------
    ' Dispose method
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If _CBuffer IsNot Nothing Then
                    ' Setting the field to Nothing makes a later Apply report InvalidBuffer
                    ' instead of touching a released buffer.
                    _CBuffer.Dispose()
                    _CBuffer = Nothing
                End If
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
