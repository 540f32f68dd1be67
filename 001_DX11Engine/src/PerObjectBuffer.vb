' Keeps one object's world, inverse-transpose world and world-view-projection matrices in a
' CPU-side copy and mirrors them into a GPU constant buffer bound to vertex-shader slot 1. The
' constructor creates the buffer for the device's immediate context and starts every matrix at
' identity. Callers set ViewProjection, then call Update with the object's world matrix, which
' derives the other two matrices and uploads them. Apply binds the buffer and re-uploads the
' current data, optionally switching context first. Failures do not throw; they are written to the
' console and kept in LastError.
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI

Imports System.Runtime.InteropServices
Imports Buffer = SlimDX.Direct3D11.Buffer

Public Class PerObjectBuffer
    Inherits IsDisposable
#Region "PerObjectBuffer Constructors"
    Public Sub New(dX11Device As DX11Device)
        If dX11Device Is Nothing Then
            _LastError = EngineResult.InvalidDevice
            Console.WriteLine("PerObjectBuffer.New: Invalid device.")
            Return
        End If

        _D3D11Context = dX11Device.D3D11Device.ImmediateContext

        ' Three 4x4 Single matrices at 64 bytes each give 192 bytes, a multiple of 16 as Direct3D
        ' 11 constant buffers require; the assert catches a layout change that breaks this.
        _CBufferSize = Marshal.SizeOf(Of CBufferStructure)()
        System.Diagnostics.Debug.Assert(_CBufferSize Mod 16 = 0, "CONSTANT BUFFFER SIZE ERROR")

        ' Default usage with no CPU access means the contents can only be changed through
        ' UpdateSubresource, which UpdateCBuffer uses.
        Dim cbd = New BufferDescription() With {
            .SizeInBytes = _CBufferSize,
            .Usage = ResourceUsage.Default,
            .CpuAccessFlags = CpuAccessFlags.None,
            .BindFlags = BindFlags.ConstantBuffer
        }

        Try
            ' Create the constant buffer (object is not initialized)
            _CBuffer = New Buffer(dX11Device.D3D11Device, cbd)
        Catch ex As Exception
            If _CBuffer IsNot Nothing Then
                _CBuffer.Dispose()
                _CBuffer = Nothing
            End If
            _LastError = EngineResult.BufferCreationFailed
            Console.WriteLine("PerObjectBuffer.New: Error: " + ex.ToString())
            Return
        End Try

        ' Initialize to identity
        _CBufferData.World = Matrix.Identity
        ' The inverse transpose of the identity is the identity, so all three matrices start as
        ' identity; nothing reaches the GPU until Apply or Update runs.
        _CBufferData.WorldInvTranspose = Me.InverseTranspose(_CBufferData.World)
        _ViewProj = Matrix.Identity

        _CBufferData.WorldViewProj = _CBufferData.World * _ViewProj
    End Sub
#End Region
#Region "PerObjectBuffer Destructors"
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposed Then
            If disposing Then
                If _CBuffer IsNot Nothing Then
                    _CBuffer.Dispose()
                    _CBuffer = Nothing
                End If
            End If
        End If

        ' Add class finalizer if unmanaged resources are added.
        MyBase.Dispose(disposing)
    End Sub
#End Region
#Region "PerObjectBuffer Implementation"
    Private _D3D11Context As DeviceContext

    Private _CBuffer As Buffer
    Private _CBufferSize As Integer
    Private _CBufferData As CBufferStructure

    Private _ViewProj As Matrix
    ''' <summary>
    ''' Setting this does not recompute WorldViewProj; the new value takes effect only at the next
    ''' Update.
    ''' </summary>
    Public Property ViewProjection As Matrix
        Get
            Return _ViewProj
        End Get
        Set(value As Matrix)
            _ViewProj = value
        End Set
    End Property

    Public ReadOnly Property World As Matrix
        Get
            Return _CBufferData.World
        End Get
    End Property

    Public ReadOnly Property WorldInvTranspose As Matrix
        Get
            Return _CBufferData.WorldInvTranspose
        End Get
    End Property

    Public ReadOnly Property WorldViewProj As Matrix
        Get
            Return _CBufferData.WorldViewProj
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResult
        Get
            Return _LastError
        End Get
    End Property

    ''' <summary>
    ''' Replaces the stored context, so later Update calls also upload through this context.
    ''' </summary>
    Public Sub Apply(context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResult.InvalidContext
            Console.WriteLine("PerObjectBuffer.Apply: Invalid context.")
            Return
        End If
        _D3D11Context = context
        Apply()
    End Sub
    Public Sub Apply()
        ' A constructor that failed leaves _CBuffer Nothing, so calls end here with InvalidBuffer
        ' instead of throwing.
        If _CBuffer Is Nothing Then
            _LastError = EngineResult.InvalidBuffer
            Console.WriteLine("PerObjectBuffer.Apply: Invalid buffer.")
            Return
        End If
        _D3D11Context.VertexShader.SetConstantBuffer(_CBuffer, 1)
        UpdateCBuffer()
    End Sub

    ''' <summary>
    ''' With SlimDX's row-vector convention, World * ViewProj applies the world transform first.
    ''' Example: World = translation (5,0,0) gives WorldInvTranspose = identity, because
    ''' InverseTranspose drops translation.
    ''' </summary>
    Public Sub Update(objToWorld As Matrix)
        _CBufferData.World = objToWorld
        _CBufferData.WorldInvTranspose = Me.InverseTranspose(_CBufferData.World)
        _CBufferData.WorldViewProj = _CBufferData.World * _ViewProj
        UpdateCBuffer()
    End Sub
#Region "Per Object Support Functions"
    Private Sub UpdateCBuffer()
        If _CBuffer Is Nothing Or _D3D11Context Is Nothing Then
            _LastError = EngineResult.InvalidBufferOrContext
            Console.WriteLine("PerObjectBuffer.UpdateCBuffer: Invalid buffer or context.")
            Return
        End If

        ' The stream is sized to exactly the structure, written from position 0 and rewound so
        ' that UpdateSubresource reads all 192 bytes from the start; Finally disposes it on
        ' success and on failure.
        Dim dsCB As DataStream = Nothing
        Try
            dsCB = New DataStream(_CBufferSize, True, True)
            dsCB.Position = 0
            dsCB.Write(_CBufferData)
            dsCB.Position = 0

            ' Both pitches are 0 because a buffer has no rows or slices; subresource 0 is the
            ' whole buffer.
            _D3D11Context.UpdateSubresource(New DataBox(0, 0, dsCB), _CBuffer, 0)
            dsCB.Close()
        Catch ex As Exception
            _LastError = EngineResult.BufferUpdateFailed
            Console.WriteLine("PerObjectBuffer.UpdateCBuffer: Error: " + ex.ToString())
        Finally
            If dsCB IsNot Nothing Then
                dsCB.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Zeroing the fourth row removes translation and M44 = 1 keeps the matrix affine, so the
    ''' result is the inverse transpose of the upper 3x3, as used for normals. Example: a uniform
    ''' scale of 2 becomes a uniform scale of 0.5.
    ''' </summary>
    Private Function InverseTranspose(m As Matrix) As Matrix
        Dim mOut As Matrix = m
        mOut.M41 = 0
        mOut.M42 = 0
        mOut.M43 = 0
        mOut.M44 = 1
        Return Matrix.Transpose(Matrix.Invert(mOut))
    End Function
#End Region

#End Region
#Region "PerObjectBuffer Declarations"
    ''' <summary>
    ''' Holds the latest failure; no method here sets it back to OK.
    ''' </summary>
    Private _LastError As EngineResult = EngineResult.OK

    ''' <summary>
    ''' Sequential layout writes World, WorldInvTranspose and WorldViewProj in this order into the
    ''' 192 bytes, and the shader sees them in that order.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
    Private Structure CBufferStructure
        Public World As Matrix
        Public WorldInvTranspose As Matrix
        Public WorldViewProj As Matrix
    End Structure
#End Region
End Class
