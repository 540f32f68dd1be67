' Holds three directional lights in a CPU-side struct and copies them into a GPU constant buffer
' that pixel shaders read from slot 4. Each light setter marks the data as changed. Update uploads
' only when something changed, while Apply binds the buffer to the given or stored context and
' always uploads. Errors are not thrown: they are recorded in LastError and written to the
' console, so callers check LastError after construction and after each call.
Imports SlimDX
Imports SlimDX.Direct3D11

Imports System.Runtime.InteropServices

Public Class BasicLightsBuffer
    Inherits IsDisposable

    'Const buffer related
    Private _D3D11Context As DeviceContext
    ''' <summary>
    ''' The GPU buffer stays Nothing when the device is missing or creation fails, and every later
    ''' upload checks for that.
    ''' </summary>
    Private _CBuffer As Buffer
    ''' <summary>
    ''' Byte size of CBufferStructure, used for both the buffer description and the upload stream.
    ''' </summary>
    Private _CBufferSize As Integer
    Private _CBufferData As CBufferStructure
    'Flags
    Private _DataSetFlag As Boolean = False
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

    Public Property DirLight1 As LightSource.DirectionalLight
        Get
            Return _CBufferData.DirLight1
        End Get
        Set(value As LightSource.DirectionalLight)
            _CBufferData.DirLight1 = value
            _DataSetFlag = True
        End Set
    End Property

    Public Property DirLight2 As LightSource.DirectionalLight
        Get
            Return _CBufferData.DirLight2
        End Get
        Set(value As LightSource.DirectionalLight)
            _CBufferData.DirLight2 = value
            _DataSetFlag = True
        End Set
    End Property

    Public Property DirLight3 As LightSource.DirectionalLight
        Get
            Return _CBufferData.DirLight3
        End Get
        Set(value As LightSource.DirectionalLight)
            _CBufferData.DirLight3 = value
            _DataSetFlag = True
        End Set
    End Property

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

    ''' <summary>
    ''' The immediate context is stored so that Apply() and Update can upload without being given a
    ''' context.
    ''' </summary>
    Sub New(dX11Device As DX11Device)

        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("BasicLightsBuffer.New: Invalid device.")
            Exit Sub
        End If

        _D3D11Context = dX11Device.D3D11Device.ImmediateContext

        _CBufferSize = Marshal.SizeOf(Of CBufferStructure)()

        ' Direct3D constant buffers must be a multiple of 16 bytes in size, and this assert only
        ' fires in debug builds.
        Debug.Assert((_CBufferSize Mod 16 = 0), "CONSTANT BUFFFER SIZE ERROR")

        ' With Default usage and no CPU access, the contents can only change through
        ' UpdateSubresource, which is what UpdateCBuffer uses.
        Dim description As New BufferDescription With {.SizeInBytes = _CBufferSize,
                                                       .Usage = ResourceUsage.Default,
                                                       .CpuAccessFlags = CpuAccessFlags.None,
                                                       .BindFlags = BindFlags.ConstantBuffer}

        Try
            _CBuffer = New Buffer(dX11Device.D3D11Device, description)
        Catch ex As Exception
            If _CBuffer IsNot Nothing Then
                _CBuffer.Dispose()
                _CBuffer = Nothing
            End If
            ' On failure the constructor returns before the default lights below are written, so
            ' CBufferData keeps zeroed lights.
            _LastError = EngineResultType.EngineResult.BufferCreationFailed
            Console.WriteLine("BasicLightsBuffer.New: Error: " & ex.ToString)
            Exit Sub
        End Try

        '================
        'Set default values
        '================

        _CBufferData.DirLight1.Ambient = New Color4(1.0F, 0.2F, 0.2F, 0.2F)
        ' The defaults go only into the CPU copy, and the dirty flag stays False here. Update
        ' alone will not send them to the GPU until a setter runs, but Apply will.
        _CBufferData.DirLight1.Diffuse = New Color4(1.0F, 0.6F, 0.6F, 0.6F)
        _CBufferData.DirLight1.Specular = New Color4(1.0F, 0.4F, 0.4F, 0.4F)
        _CBufferData.DirLight1.Direction = New Vector3(1.0F, -1.0F, 1.0F)
        _CBufferData.DirLight1.AmbientIntensity = 0.4F

        _CBufferData.DirLight2.Ambient = New Color4(1.0F, 0.0F, 0.0F, 0.0F)
        _CBufferData.DirLight2.Diffuse = New Color4(1.0F, 0.3F, 0.3F, 0.3F)
        _CBufferData.DirLight2.Specular = New Color4(1.0F, 0.2F, 0.2F, 0.2F)
        _CBufferData.DirLight2.Direction = New Vector3(-1.0F, -1.0F, 1.0F)
        _CBufferData.DirLight2.AmbientIntensity = 0.4F

        _CBufferData.DirLight3.Ambient = New Color4(1.0F, 0.0F, 0.0F, 0.0F)
        _CBufferData.DirLight3.Diffuse = New Color4(1.0F, 0.2F, 0.2F, 0.2F)
        _CBufferData.DirLight3.Specular = New Color4(1.0F, 0.0F, 0.0F, 0.0F)
        _CBufferData.DirLight3.Direction = New Vector3(0.0F, -1.0F, -1.0F)
        _CBufferData.DirLight3.AmbientIntensity = 0.4F

    End Sub

    ''' <summary>
    ''' Sequential layout with Pack 1 puts the three lights back to back with no padding added
    ''' between them. The uploaded bytes are therefore the fields in declaration order, and their
    ''' total must pass the 16-byte assert.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure CBufferStructure
        Public DirLight1 As LightSource.DirectionalLight
        Public DirLight2 As LightSource.DirectionalLight
        Public DirLight3 As LightSource.DirectionalLight
    End Structure

#Region "Apply and Update"

    ''' <summary>
    ''' Replaces the stored context, so later Apply() and Update calls also target this context.
    ''' </summary>
    Public Sub Apply(context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("BasicLightsBuffer.Apply: Invalid context.")
            Exit Sub
        End If
        _D3D11Context = context
        Apply()
    End Sub

    Public Sub Apply()
        If _CBuffer Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidBuffer
            Console.WriteLine("BasicLightsBuffer.Apply: Invalid buffer.")
            Exit Sub
        End If
        ' Binding happens before the upload. The upload runs every time and does not clear the
        ' dirty flag, so a following Update uploads the same data again if a setter ran before
        ' Apply.
        _D3D11Context.PixelShader.SetConstantBuffer(_CBuffer, 4)
        UpdateCBuffer()
    End Sub

    Public Sub Update()
        If _DataSetFlag Then
            ' LastError is reset before the upload, so a successful upload clears an earlier error
            ' and a failed one overwrites it.
            _LastError = EngineResultType.EngineResult.OK
            UpdateCBuffer()
            _DataSetFlag = False
        End If
    End Sub

#End Region

    Private Sub UpdateCBuffer()

        If _CBuffer Is Nothing Or _D3D11Context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidBufferOrContext
            Console.WriteLine("BasicLightsBuffer.UpdateCBuffer: Invalid buffer or context.")
            Exit Sub
        End If

        Dim cbStream As DataStream = Nothing
        Try
            ' The stream is sized to the whole struct. It is rewound after the write so that
            ' UpdateSubresource reads from the first byte.
            cbStream = New DataStream(_CBufferSize, True, True)
            cbStream.Position = 0
            cbStream.Write(_CBufferData)
            cbStream.Position = 0

            ' Row and slice pitch are 0 because a buffer is one-dimensional, and subresource 0 is
            ' the whole buffer.
            _D3D11Context.UpdateSubresource(New DataBox(0, 0, cbStream), _CBuffer, 0)

            cbStream.Close()

        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.BufferUpdateFailed
            Console.WriteLine("BasicLightsBuffer.UpdateCBuffer: Error: " & ex.ToString)

        Finally
            ' Disposes the stream on both the success path and the exception path.
            If cbStream IsNot Nothing Then cbStream.Dispose()
        End Try

    End Sub

#Region "IDisposable Support"

    ''' <summary>
    ''' The GPU buffer is released only on the explicit dispose path, and only once, guarded by the
    ''' base class disposed flag.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If _CBuffer IsNot Nothing Then
                    _CBuffer.Dispose()
                    _CBuffer = Nothing
                End If
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
