' Holds material constants for the pixel shader (ambient, diffuse, specular and emissive colours,
' specular power, a texture flag and a UV transform) and copies them into a Direct3D 11 constant
' buffer at pixel-shader slot 2. The constructor creates the buffer and a default material that
' every Update starts from. Fields an overload does not set therefore fall back to the defaults
' rather than keeping earlier values. Apply binds and uploads, and each Update overload rebuilds
' the structure and uploads at once. Failures are recorded in LastError and written to the
' console.
Imports SlimDX.Direct3D11
Imports SlimDX

Public Class PerMaterialBuffer
    Inherits IsDisposable
    '-----------------------------------------------------------------------------
    ' Class variables
    Private _D3D11Context As DeviceContext
    Private _CBuffer As Buffer
    Private _CBufferSize As Integer
    Private _CBufferData As CBufferStructure
    ''' <summary>
    ''' Template copied into _CBufferData at the start of each Update; it is not uploaded directly.
    ''' </summary>
    Private _DefaultMat As CBufferStructure
    Private _LastError As EngineResult = EngineResult.OK
    ''' <summary>
    ''' Concrete buffer data structure
    ''' </summary>
    <System.Runtime.InteropServices.StructLayoutAttribute _
        (System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)> _
    Private Structure CBufferStructure
        Public MatAmbient As Color4
        Public MatDiffuse As Color4
        Public MatSpecular As Color4
        Public MatEmissive As Color4
        ''' <summary>
        ''' Four Color4 fields take 64 bytes. MatSpecPower, MatPad0 and UseTexture together fill one
        ''' 16-byte register, so UVTransform starts on a register boundary, 144 bytes in all. The
        ''' order must match the shader's declaration.
        ''' </summary>
        Public MatSpecPower As Single
        Public MatPad0 As Vector2
        Public UseTexture As UInt32
        Public UVTransform As Matrix
    End Structure
    '-----------------------------------------------------------------------------
    ' Properties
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
            Console.WriteLine("PerMaterialBuffer.New: Invalid device.")
        Else
            _D3D11Context = dX11Device.D3D11Device.ImmediateContext

            ' setup buffer structure with min 16 multiple
            _CBufferSize = Runtime.InteropServices.Marshal.SizeOf(Of CBufferStructure)()
            ' 144 passes this check; any change to the structure must keep the size a multiple of
            ' 16.
            Debug.Assert((_CBufferSize Mod 16) = 0, "CONSTANT BUFFFER SIZE ERROR")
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
                _LastError = EngineResult.BufferCreationFailed
                Console.WriteLine("PerMaterialBuffer.New: Error: " & ex.ToString())
                Return
            End Try
            ' Initialize constant buffer default texture material
            With _DefaultMat
                .MatAmbient = New Color4(1.0F, 0.0F, 0.0F, 0.0F)
                .MatDiffuse = New Color4(1.0F, 0.0F, 0.0F, 0.0F)
                .MatSpecular = New Color4(1.0F, 0.5F, 0.5F, 0.5F)
                .MatEmissive = New Color4(0)
                .MatSpecPower = 15.0F
                ' Nothing gives a zero Vector2 for the padding slot.
                .MatPad0 = Nothing
                ' Because each Update copies these defaults, neither overload turns texturing on
                ' or changes the UV transform from identity.
                .UseTexture = 0
                .UVTransform = Matrix.Identity
            End With
            ' Initialize constant buffer data structure
            _CBufferData = _DefaultMat
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' Public class methods
    Public Sub Apply(context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResult.InvalidContext
            Console.WriteLine("PerMaterialBuffer.Apply: Invalid context.")
        Else
            _D3D11Context = context
            Apply()
        End If
    End Sub
    ''' <summary>
    ''' Binds only to the pixel stage at slot 2 (register b2), then uploads the current structure.
    ''' </summary>
    Public Sub Apply()
        ' Verify valid context and buffer
        If _CBuffer Is Nothing Then
            _LastError = EngineResult.InvalidBuffer
            Console.WriteLine("PerMaterialBuffer.Apply: Invalid buffer.")
        Else
            ' Apply buffer to PS pipeline stage at slot 2
            _D3D11Context.PixelShader.SetConstantBuffer(_CBuffer, 2)
            ' Update buffer in case we have not yet done so
            UpdateCBuffer()
        End If
    End Sub
    Public Sub Update(material As Material9Type.Material9)
        ' Starts from the defaults, then copies the four colours and the power from the material;
        ' UseTexture and UVTransform keep their default values.
        _CBufferData = _DefaultMat
        _CBufferData.MatAmbient = material.Ambient
        _CBufferData.MatDiffuse = material.Diffuse
        _CBufferData.MatSpecular = material.Specular
        _CBufferData.MatEmissive = material.Emissive
        _CBufferData.MatSpecPower = material.Power
        _LastError = EngineResult.OK
        UpdateCBuffer()
    End Sub
    Public Sub Update(matColor As System.Drawing.Color)
        ' The same colour goes to ambient and diffuse; specular, emissive and power come from the
        ' default material.
        _CBufferData = _DefaultMat
        _CBufferData.MatAmbient = CType(matColor, Color4)
        _CBufferData.MatDiffuse = CType(matColor, Color4)
        _LastError = EngineResult.OK
        UpdateCBuffer()
    End Sub
    '-----------------------------------------------------------------------------
    ' Private class methods
    Private Sub UpdateCBuffer()
        ' Validate the buffer & Data
        If _CBuffer Is Nothing Or _D3D11Context Is Nothing Then
            _LastError = EngineResult.InvalidBufferOrContext
            Console.WriteLine("PerMaterialBuffer.UpdateCBuffer: Invalid buffer or context.")
            Return
        End If
        ' Create stream containing data & push to buffer
        Dim Stream As DataStream = Nothing
        Try
            ' A fresh stream of exactly the structure size is made for each upload and disposed in
            ' Finally whatever the outcome.
            Stream = New DataStream(_CBufferSize, True, True)
            Stream.Position = 0
            Stream.Write(Of CBufferStructure)(_CBufferData)
            Stream.Position = 0
            ' Copies the full structure into the buffer. There is no dirty flag here, so every
            ' Update and Apply call uploads.
            _D3D11Context.UpdateSubresource(New DataBox(0, 0, Stream), _CBuffer, 0)
            Stream.Close()
        Catch ex As Exception
            _LastError = EngineResult.BufferUpdateFailed
            Console.WriteLine("PerMaterialBuffer.UpdateCBuffer: Error: " & ex.ToString())
        Finally
            If Stream IsNot Nothing Then Stream.Dispose()
        End Try
    End Sub
    '-----------------------------------------------------------------------------
    ' Dispose method
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If _CBuffer IsNot Nothing Then
                    ' Nothing afterwards makes Apply report InvalidBuffer rather than use a
                    ' released buffer.
                    _CBuffer.Dispose()
                    _CBuffer = Nothing
                End If
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
