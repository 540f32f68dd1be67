' Builds a flat rectangular grid mesh on the Y = 0 plane, centred on the origin, and draws it as a
' triangle list on a Direct3D 11 device. The mesh lives in a vertex buffer and a 16-bit index
' buffer. The constructor fills the vertex buffer first and the index buffer second; if the second
' fails, the first is released, so a failed construction leaves neither buffer. Apply binds both
' buffers to the input assembler of the cached context, and Draw issues one indexed draw over
' every index. Errors go to LastError and the console rather than being thrown, and the object
' disposes itself when the device raises Disposing.
Imports SlimDX
Imports SlimDX.Direct3D11
Imports System.Runtime.InteropServices

Public Class GroundPrimitive
    Inherits IsDisposable
    '-----------------------------------------------------------------------------
    ' Class variables
    Private _D3D11Device As Device
    Private _D3D11Context As DeviceContext
    ''' <summary>
    ''' Holds the code of the latest failure. The constructor and the buffer builders set failure
    ''' codes, and only Apply(context) sets it back to OK.
    ''' </summary>
    Private _LastError As EngineResult = EngineResult.OK
    Private _VertexBuffer As Buffer
    Private _IndexBuffer As Buffer
    ''' <summary>
    ''' Number of indices, columns * rows * 6 (two triangles per cell). CreateIndexBuffer sets it
    ''' and Draw passes it to DrawIndexed.
    ''' </summary>
    Private _IndexLength As Integer
    ''' <summary>
    ''' Set on the first Apply failure, so the console message is written once and Draw skips its
    ''' call. Only a successful Apply(context) clears it.
    ''' </summary>
    Private _ApplyFailed As Boolean = False
    '-----------------------------------------------------------------------------
    ' Properties
    Public ReadOnly Property Layout() As VertexLayout
        Get
            Return VertexLayout.PositionNormalTextured
        End Get
    End Property
    Public ReadOnly Property LastError As EngineResult
        Get
            Return _LastError
        End Get
    End Property
    '-----------------------------------------------------------------------------
    ' Constructor 
    Public Sub New(dX11Device As DX11Device, xWidth As Single, zDepth As Single, xColumns As Integer, zRows As Integer)
        If dX11Device Is Nothing Then
            _LastError = EngineResult.InvalidDevice
            Console.WriteLine("GroundPrimitive.New: Invalid device.")
        Else
            _D3D11Device = dX11Device.D3D11Device
            ' The immediate context is used until Apply(context) replaces it.
            _D3D11Context = _D3D11Device.ImmediateContext
            ' Create the vertex buffer
            If Not CreateVertexBuffer(xWidth, zDepth, xColumns, zRows) Then
                Return
            End If
            ' Create the index buffer
            If Not CreateIndexBuffer(xColumns, zRows) Then
                ' Releases the vertex buffer that was already built, so Apply later reports
                ' InvalidVertexOrIndexBuffer instead of binding only half the mesh.
                _VertexBuffer.Dispose()
                _VertexBuffer = Nothing
                Return
            End If
            ' Associate with the DX11Device's Disposing event
            AddHandler dX11Device.Disposing, AddressOf Dispose
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' Public class methods
    Public Sub Apply(context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResult.InvalidContext
            If Not _ApplyFailed Then
                Console.WriteLine("GroundPrimitive.Apply: Invalid context.")
                _ApplyFailed = True
            End If
        Else
            _LastError = EngineResult.OK
            _ApplyFailed = False
            ' Later calls to Apply() and Draw use this context.
            _D3D11Context = context
            Apply()
        End If
    End Sub
    Public Sub Apply()
        If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
            _LastError = EngineResult.InvalidVertexOrIndexBuffer
            If Not _ApplyFailed Then
                Console.WriteLine("GroundPrimitive.Apply: Invalid vertex or index buffer.")
                _ApplyFailed = True
            End If
        Else
            With _D3D11Context
                .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
                ' Binds slot 0 with offset 0 and the PositionNormalTextured stride. The stride has
                ' to match the structure CreateVertexBuffer writes, or vertices would be read out
                ' of step.
                .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, CustomVertex.StrideSize(VertexLayout.PositionNormalTextured), 0))
                ' R16_UInt matches the UInt16 values CreateIndexBuffer writes, so the vertex count
                ' (columns + 1) * (rows + 1) has to fit in 16 bits.
                .InputAssembler.SetIndexBuffer(_IndexBuffer, SlimDX.DXGI.Format.R16_UInt, 0)
            End With
        End If
    End Sub
    Public Sub Draw()
        ' After a failed Apply, no draw is issued with missing buffers or context.
        If _ApplyFailed Then Return
        ' Draws _IndexLength indices from index 0 with base vertex 0, using the topology and
        ' buffers that Apply bound.
        _D3D11Context.DrawIndexed(_IndexLength, 0, 0)
    End Sub
    '-----------------------------------------------------------------------------
    ' Private class methods
    Private Function CreateVertexBuffer(width As Single, depth As Single, columns As Integer, rows As Integer) As Boolean
        Dim bufferDesc As BufferDescription
        ' One vertex per grid corner: a grid of columns by rows cells has (columns + 1) * (rows +
        ' 1) corners.
        Dim nBytes As Long = (columns + 1) * (rows + 1) * Marshal.SizeOf(Of CustomVertex.PositionNormalTextured)()
        Dim stream As DataStream = Nothing
        Dim vertex As CustomVertex.PositionNormalTextured
        Dim startX As Single
        Dim startZ As Single
        Dim incrementX As Single
        Dim incrementZ As Single
        Dim spreadX As Single
        Dim spreadZ As Single
        Dim blockX As Single
        Dim blockZ As Single
        Dim column As Integer
        Dim row As Integer
        ' Setup Description -----------------------------------------------------
        bufferDesc = New BufferDescription()
        bufferDesc.SizeInBytes = nBytes
        bufferDesc.Usage = ResourceUsage.Default
        bufferDesc.BindFlags = BindFlags.VertexBuffer
        bufferDesc.CpuAccessFlags = CpuAccessFlags.None
        bufferDesc.OptionFlags = ResourceOptionFlags.None
        ' Fill the vertex buffer
        Try
            ' Readable, writable stream sized to exactly the vertex data.
            stream = New DataStream(nBytes, True, True)
            stream.Position = 0
            ' Half extents: X runs from -width/2 to +width/2, and Z runs from +depth/2 down to
            ' -depth/2.
            startX = width * 0.5F
            startZ = depth * 0.5F
            incrementX = width / columns
            incrementZ = depth / rows
            ' Texture step per cell, so U and V each span 0 to 1 once across the whole grid.
            spreadX = 1.0F / columns
            spreadZ = 1.0F / rows
            ' Column-major order: the vertex at (column, row) lands at index column * (rows + 1) +
            ' row, which CreateIndexBuffer relies on. Example: width 10, depth 4, columns 2, rows
            ' 2 gives X = -5, 0, 5, Z = 2, 0, -2, and U, V = 0, 0.5, 1, for nine vertices.
            For column = 0 To columns
                blockX = -startX + column * incrementX
                For row = 0 To rows
                    blockZ = startZ - row * incrementZ
                    vertex.Position = New Vector3(blockX, 0.0F, blockZ)
                    ' All normals point along +Y, matching the flat plane.
                    vertex.Normal = New Vector3(0.0F, 1.0F, 0.0F)
                    vertex.TexCoord = New Vector2(column * spreadX, row * spreadZ)
                    stream.Write(Of CustomVertex.PositionNormalTextured)(vertex)
                Next
            Next
            ' Rewinds so the Buffer constructor reads the initial data from the first vertex.
            stream.Position = 0
            '' Create buffer with initialization -------------
            _VertexBuffer = New Buffer(_D3D11Device, stream, bufferDesc)
            stream.Close()
            Return (True)
        Catch ex As Exception
            _LastError = EngineResult.VertexBufferCreationFailed
            Console.WriteLine("GroundPrimitive.CreateVertexBuffer: Error: " & ex.ToString())
            Return (False)
        Finally
            ' The stream is disposed on success and on failure; the buffer was already initialised
            ' from it at creation.
            If stream IsNot Nothing Then stream.Dispose()
        End Try
    End Function
    Private Function CreateIndexBuffer(columns As Integer, rows As Integer) As Boolean
        Dim bufferDesc As BufferDescription
        ' Two triangles of three indices per cell. With 2 by 2 cells that is 24 indices, or 48
        ' bytes as UInt16.
        _IndexLength = columns * rows * 6
        Dim nBytes As Long = _IndexLength * Marshal.SizeOf(Of UInt16)()
        Dim stream As DataStream = Nothing
        Dim column As Integer
        Dim row As Integer
        Dim blockVert As Integer
        ' Setup Description -----------------------------------------------------
        bufferDesc = New BufferDescription()
        bufferDesc.SizeInBytes = nBytes
        bufferDesc.Usage = ResourceUsage.Default
        bufferDesc.BindFlags = BindFlags.IndexBuffer
        bufferDesc.CpuAccessFlags = CpuAccessFlags.None
        bufferDesc.OptionFlags = ResourceOptionFlags.None
        ' Fill the index buffer
        Try
            stream = New DataStream(nBytes, True, True)
            stream.Position = 0
            ' Vertices per column, which is the distance between neighbouring columns in the
            ' column-major vertex order.
            Dim colVert As Integer = rows + 1
            For column = 0 To (columns - 1)
                blockVert = column * colVert
                For row = 0 To (rows - 1)
                    ' First triangle of the cell: (column, row), (column + 1, row), (column, row +
                    ' 1). For column 0, row 0 with rows = 2, this writes 0, 3, 1.
                    stream.Write(Of UInt16)(blockVert + row)
                    stream.Write(Of UInt16)(blockVert + colVert + row)
                    stream.Write(Of UInt16)(blockVert + row + 1)
                    ' Second triangle: (column, row + 1), (column + 1, row), (column + 1, row +
                    ' 1), which gives 1, 3, 4 in the same example. Traced on X and Z, both
                    ' triangles share the same winding.
                    stream.Write(Of UInt16)(blockVert + row + 1)
                    stream.Write(Of UInt16)(blockVert + colVert + row)
                    stream.Write(Of UInt16)(blockVert + colVert + row + 1)
                Next
            Next
            stream.Position = 0
            '' Create buffer with initialization -------------
            _IndexBuffer = New Buffer(_D3D11Device, stream, bufferDesc)
            stream.Close()
            Return (True)
        Catch ex As Exception
            _LastError = EngineResult.IndexBufferCreationFailed
            Console.WriteLine("GroundPrimitive.CreateIndexBuffer: Error: " & ex.ToString())
            Return (False)
        Finally
            If stream IsNot Nothing Then stream.Dispose()
        End Try
    End Function
    '-----------------------------------------------------------------------------
    ' Dispose method
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                ' Both GPU buffers are released only when disposing is True; the base call then
                ' finishes the dispose.
                If _VertexBuffer IsNot Nothing Then _VertexBuffer.Dispose()
                If _IndexBuffer IsNot Nothing Then _IndexBuffer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
