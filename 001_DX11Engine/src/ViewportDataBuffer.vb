' Keeps a CPU copy of per-viewport parameters: viewport size, the NDC size of one pixel, and line
' and path half-widths. It mirrors them into a 32-byte constant buffer bound to geometry shader
' slot 5. Property setters change only the CPU copy and raise a dirty flag. Update() uploads only
' when that flag is set, while Apply and the sized Update overloads always upload. The constructor
' does not raise the flag, so the first upload happens through Apply or a sized Update. Failures
' go to LastError and the console rather than throwing.
Imports SlimDX
Imports SlimDX.D3DCompiler
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI

Imports System.IO
Imports System.Drawing
Imports System.Runtime.InteropServices

Public Class ViewportDataBuffer
    Inherits IsDisposable

#Region " Private Structures "

    ''' <summary>
    ''' Sequential layout with Pack 1 keeps the eight Singles contiguous, 32 bytes with no padding,
    ''' so the bytes written match the shader's float layout.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)>
    Private Structure CBufferStructure
        Public ViewportSizeX As Single
        Public ViewportSizeY As Single
        Public NdcPixelSizeX As Single  '2.0F / ViewportSizeX
        Public NdcPixelSizeY As Single  '2.0F / ViewportSizeY
        Public LineHalfWidth As Single   'Line half-width in NDC pixels
        Public PathHalfWidth As Single   'Path half-width in NDC pixels
        ''' <summary>
        ''' The two reserved Singles bring the structure to 32 bytes, two 16-byte constant
        ''' registers.
        ''' </summary>
        Public Reserved1 As Single
        Public Reserved2 As Single       'Reserved for future use
    End Structure

#End Region

#Region " Private Members "
    Private _D3D11Context As DeviceContext
    Private _CBuffer As Buffer
    Private _CBufferSize As Integer
    Private _CBufferData As CBufferStructure
    ''' <summary>
    ''' Dirty flag read and cleared by the parameterless Update.
    ''' </summary>
    Private _DataSetFlag As Boolean = False
    Private _LastError As EngineResult = EngineResult.OK
#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Stored as a half-width; values below 2 are clamped to half-width 1. Example: setting 5
    ''' stores 2.5 and reads back 5, while setting 0 stores 1 and reads back 2.
    ''' </summary>
    Public Property LineWidth As Integer
        Get
            Return CInt(_CBufferData.LineHalfWidth * 2.0F)
        End Get
        Set(value As Integer)
            If value < 2 Then
                _CBufferData.LineHalfWidth = 1.0F
            Else
                _CBufferData.LineHalfWidth = value * 0.5F
            End If
            _DataSetFlag = True
        End Set
    End Property

    Public Property PathWidth As Integer
        Get
            Return CInt(_CBufferData.PathHalfWidth * 2.0F)
        End Get
        Set(value As Integer)
            If value < 2 Then
                _CBufferData.PathHalfWidth = 1.0F
            Else
                _CBufferData.PathHalfWidth = value * 0.5F
            End If
            _DataSetFlag = True
        End Set
    End Property


    ''' <summary>
    ''' Setting 800x600 gives NDC pixel sizes 2/800 = 0.0025 and 2/600 ≈ 0.00333, because NDC spans
    ''' 2 units across the viewport.
    ''' </summary>
    Public Property ClientSize As Size
        Get
            Dim size As New Size(CInt(_CBufferData.ViewportSizeX), CInt(_CBufferData.ViewportSizeY))
            Return size
        End Get
        Set(value As Size)
            _CBufferData.ViewportSizeX = value.Width
            _CBufferData.ViewportSizeY = value.Height
            _CBufferData.NdcPixelSizeX = 2.0F / _CBufferData.ViewportSizeX
            _CBufferData.NdcPixelSizeY = 2.0F / _CBufferData.ViewportSizeY
            _DataSetFlag = True
        End Set
    End Property

    ''' <summary>
    ''' Changes only the X size and its NDC pixel size; Y is untouched.
    ''' </summary>
    Public Property ClientWidth As Integer
        Get
            Return CInt(_CBufferData.ViewportSizeX)
        End Get
        Set(value As Integer)
            _CBufferData.ViewportSizeX = value
            _CBufferData.NdcPixelSizeX = 2.0F / _CBufferData.ViewportSizeX
            _DataSetFlag = True
        End Set
    End Property

    Public Property ClientHeight As Integer
        Get
            Return CInt(_CBufferData.ViewportSizeY)
        End Get
        Set(value As Integer)
            _CBufferData.ViewportSizeY = value
            _CBufferData.NdcPixelSizeY = 2.0F / _CBufferData.ViewportSizeY
            _DataSetFlag = True
        End Set
    End Property

    Public ReadOnly Property NdcPixelSizeX As Single
        Get
            Return _CBufferData.NdcPixelSizeX
        End Get
    End Property

    Public ReadOnly Property NdcPixelSizeY As Single
        Get
            Return _CBufferData.NdcPixelSizeY
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResult
        Get
            Return _LastError
        End Get
    End Property

#End Region

#Region " Constructors and Destructor "

    Public Sub New(dX11Device As DX11Device, clientWidth As Integer, clientHeight As Integer)
        If (dX11Device Is Nothing) Then
            _LastError = EngineResult.InvalidDevice
            Console.WriteLine("ViewportDataBuffer.New: Invalid device.")
            Return
        End If
        _D3D11Context = dX11Device.D3D11Device.ImmediateContext
        ' Eight 4-byte Singles give 32 bytes.
        _CBufferSize = Marshal.SizeOf(Of CBufferStructure)()
        ' Direct3D 11 constant buffers must be a multiple of 16 bytes in size.
        Debug.Assert(_CBufferSize Mod 16 = 0, "CONSTANT BUFFFER SIZE ERROR")

        Dim bufferDesc As BufferDescription
        bufferDesc = New BufferDescription()
        With bufferDesc
            .SizeInBytes = _CBufferSize
            ' Default usage with no CPU access means contents change only through
            ' UpdateSubresource in UpdateCBuffer.
            .Usage = ResourceUsage.Default
            .CpuAccessFlags = CpuAccessFlags.None
            .BindFlags = BindFlags.ConstantBuffer
        End With

        Try
            _CBuffer = New Buffer(dX11Device.D3D11Device, bufferDesc)
        Catch ex As Exception
            If Not _CBuffer Is Nothing Then
                _CBuffer.Dispose()
                _CBuffer = Nothing
            End If
            _LastError = EngineResult.BufferCreationFailed
            Console.WriteLine("ViewportDataBuffer.New: Error: " + ex.ToString)
            Return
        End Try

        'Client size
        _CBufferData.ViewportSizeX = clientWidth
        _CBufferData.ViewportSizeY = clientHeight
        _CBufferData.NdcPixelSizeX = 2.0F / _CBufferData.ViewportSizeX
        _CBufferData.NdcPixelSizeY = 2.0F / _CBufferData.ViewportSizeY
        _CBufferData.LineHalfWidth = 2.0F
        _CBufferData.PathHalfWidth = 2.0F
        _CBufferData.Reserved1 = 0.0F
        _CBufferData.Reserved2 = 0.0F
    End Sub

#End Region

#Region " Public Methods "
    'Set or update context, set buffer in proper shader
    Public Sub Apply(context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResult.InvalidContext
            Console.WriteLine("ViewportDataBuffer.Apply: Invalid context.")
            Return
        End If
        ' The context is kept for later Update calls as well as for this bind.
        _D3D11Context = context
        Apply()
    End Sub

    Public Sub Apply()
        If _CBuffer Is Nothing Then
            _LastError = EngineResult.InvalidBuffer
            Console.WriteLine("ViewportDataBuffer.Apply: Invalid buffer.")
            Return
        End If
        ' Every Apply binds and uploads the whole structure regardless of the dirty flag, and does
        ' not clear the flag.
        _D3D11Context.GeometryShader.SetConstantBuffer(_CBuffer, 5)      'Slot 5 as per our geometry shaders' pseudo-standard
        UpdateCBuffer()
    End Sub

    ''' <summary>
    ''' LastError is reset before the upload, and the flag is cleared even if the upload then fails,
    ''' so failed data is not retried by the next call.
    ''' </summary>
    Public Sub Update()
        If _DataSetFlag Then
            _LastError = EngineResult.OK
            UpdateCBuffer()
            _DataSetFlag = False
        End If
    End Sub

    ''' <summary>
    ''' Always uploads; since the whole structure is written, any pending width changes go up with
    ''' the new size.
    ''' </summary>
    Public Sub Update(viewport As Viewport)
        _LastError = EngineResult.OK
        _CBufferData.ViewportSizeX = viewport.Width
        _CBufferData.ViewportSizeY = viewport.Height
        _CBufferData.NdcPixelSizeX = 2.0F / _CBufferData.ViewportSizeX
        _CBufferData.NdcPixelSizeY = 2.0F / _CBufferData.ViewportSizeY
        UpdateCBuffer()
        _DataSetFlag = False
    End Sub

    ''' <summary>
    ''' Same as the Viewport overload but takes pixel sizes directly.
    ''' </summary>
    Public Sub Update(clientWidth As Integer, clientHeight As Integer)
        _LastError = EngineResult.OK
        _CBufferData.ViewportSizeX = clientWidth
        _CBufferData.ViewportSizeY = clientHeight
        _CBufferData.NdcPixelSizeX = 2.0F / _CBufferData.ViewportSizeX
        _CBufferData.NdcPixelSizeY = 2.0F / _CBufferData.ViewportSizeY
        UpdateCBuffer()
        _DataSetFlag = False
    End Sub

#End Region

#Region " Private Methods "

    Private Sub UpdateCBuffer()
        ' Both are checked because a failed constructor can leave either one Nothing.
        If _CBuffer Is Nothing Or _D3D11Context Is Nothing Then
            _LastError = EngineResult.InvalidBufferOrContext
            Console.WriteLine("ViewportDataBuffer.UpdateCBuffer: Invalid buffer or context.")
            Return
        End If
        Dim data As DataStream = Nothing
        Try
            data = New DataStream(_CBufferSize, True, True)
            data.Position = 0
            data.Write(_CBufferData)
            data.Position = 0
            ' Replaces the entire constant buffer from the stream; the pitches are zero because a
            ' buffer has no rows or slices.
            _D3D11Context.UpdateSubresource(New DataBox(0, 0, data), _CBuffer, 0)   'Update CBuffer
            data.Close()
        Catch ex As Exception
            _LastError = EngineResult.BufferUpdateFailed
            Console.WriteLine("ViewportDataBuffer.UpdateCBuffer: Error: " + ex.ToString)
        Finally
            If Not data Is Nothing Then
                data.Dispose()
            End If
        End Try
    End Sub

#End Region

#Region " IDisposable Support "

    ''' <summary>
    ''' Releases the constant buffer only on an explicit dispose.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                'DISPOSE OF UNMANAGED RESOURCES
                If Not _CBuffer Is Nothing Then _CBuffer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
