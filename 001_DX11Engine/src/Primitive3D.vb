Imports SlimDX
Imports SlimDX.Direct3D11
Imports System.Runtime.InteropServices

''' <summary>
''' Base of the generated primitives (sphere, cone, cylinder, super-ellipsoid). A subclass fills
''' VertexArray, IndexArray (three per triangle) and NormalArray (one per triangle), then calls
''' CreateContentObject, which turns them into a PositionNormal vertex buffer and a 32-bit index
''' buffer. Apply binds them, Draw draws them.
''' </summary>
Public MustInherit Class Primitive3D
    Inherits IsDisposable

    Private _D3D11Device As Device
    Private _D3D11Context As DeviceContext
    Private _LastError As EngineResult = EngineResult.OK
    Private _VertexBuffer As Buffer
    Private _IndexBuffer As Buffer
    Private _IndexLength As Integer
    Private _ApplyFailed As Boolean = False

    ' Filled by the subclass.
    Protected VertexArray() As Vector3
    Protected IndexArray() As Integer
    Protected NormalArray() As Vector3

    Public ReadOnly Property Layout() As VertexLayout
        Get
            Return VertexLayout.PositionNormal
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResult
        Get
            Return _LastError
        End Get
    End Property

    Protected Sub New(dX11Device As DX11Device)
        If dX11Device Is Nothing Then
            _LastError = EngineResult.InvalidDevice
            Console.WriteLine("Primitive3D.New: Invalid device.")
        Else
            _D3D11Device = dX11Device.D3D11Device
            _D3D11Context = _D3D11Device.ImmediateContext
            AddHandler dX11Device.Disposing, AddressOf Dispose
        End If
    End Sub

    Public Sub Apply(context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResult.InvalidContext
            If Not _ApplyFailed Then
                Console.WriteLine("Primitive3D.Apply: Invalid context.")
                _ApplyFailed = True
            End If
        Else
            _LastError = EngineResult.OK
            _ApplyFailed = False
            _D3D11Context = context
            Apply()
        End If
    End Sub

    Public Sub Apply()
        If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
            _LastError = EngineResult.InvalidVertexOrIndexBuffer
            If Not _ApplyFailed Then
                Console.WriteLine("Primitive3D.Apply: Invalid vertex or index buffer.")
                _ApplyFailed = True
            End If
        Else
            With _D3D11Context
                .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
                .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, CustomVertex.StrideSize(VertexLayout.PositionNormal), 0))
                .InputAssembler.SetIndexBuffer(_IndexBuffer, SlimDX.DXGI.Format.R32_UInt, 0)
            End With
        End If
    End Sub

    Public Sub Draw()
        If _ApplyFailed Then Return
        _D3D11Context.DrawIndexed(_IndexLength, 0, 0)
    End Sub

    ''' <summary>
    ''' smooth: one vertex per position, its normal the normalized sum of the normals of the
    ''' triangles that use it, indices as given. Flat: each triangle gets its own three vertices
    ''' carrying its face normal, and the indices are 0..n-1.
    ''' </summary>
    Protected Sub CreateContentObject(smooth As Boolean)
        Dim vertices() As CustomVertex.PositionNormal
        Dim indices() As Integer
        Dim i As Integer

        If smooth Then
            Dim normals(VertexArray.Length - 1) As Vector3
            For i = 0 To IndexArray.Length - 1
                normals(IndexArray(i)) += NormalArray(i \ 3)
            Next
            ReDim vertices(VertexArray.Length - 1)
            For i = 0 To VertexArray.Length - 1
                vertices(i).Position = VertexArray(i)
                vertices(i).Normal = Vector3.Normalize(normals(i))
            Next
            indices = IndexArray
        Else
            ReDim vertices(IndexArray.Length - 1)
            ReDim indices(IndexArray.Length - 1)
            For i = 0 To IndexArray.Length - 1
                vertices(i).Position = VertexArray(IndexArray(i))
                vertices(i).Normal = NormalArray(i \ 3)
                indices(i) = i
            Next
        End If

        _VertexBuffer = CreateBuffer(vertices, BindFlags.VertexBuffer, EngineResult.VertexBufferCreationFailed)
        If _VertexBuffer Is Nothing Then Return
        _IndexLength = indices.Length
        _IndexBuffer = CreateBuffer(indices, BindFlags.IndexBuffer, EngineResult.IndexBufferCreationFailed)
    End Sub

    ''' <summary>
    ''' A buffer holding the items, bound as bindFlags (indices are written as 32-bit values);
    ''' Nothing, with LastError set to failure, if it cannot be made.
    ''' </summary>
    Private Function CreateBuffer(Of T As Structure)(items() As T, bindFlags As BindFlags, failure As EngineResult) As Buffer
        Dim bufferDesc As New BufferDescription() With {
            .SizeInBytes = items.Length * Marshal.SizeOf(Of T)(),
            .Usage = ResourceUsage.Default,
            .BindFlags = bindFlags,
            .CpuAccessFlags = CpuAccessFlags.None,
            .OptionFlags = ResourceOptionFlags.None
        }
        Dim stream As DataStream = Nothing
        Try
            stream = New DataStream(items, True, True)
            stream.Position = 0
            CreateBuffer = New Buffer(_D3D11Device, stream, bufferDesc)
            stream.Close()
        Catch ex As Exception
            _LastError = failure
            Console.WriteLine("Primitive3D.CreateBuffer: Error: " & ex.ToString())
            Return Nothing
        Finally
            If stream IsNot Nothing Then stream.Dispose()
        End Try
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If _VertexBuffer IsNot Nothing Then _VertexBuffer.Dispose()
                If _IndexBuffer IsNot Nothing Then _IndexBuffer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
