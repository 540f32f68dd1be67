' Builds a three-axis coordinate icon as a solid mesh and draws it with Direct3D 11 through
' SlimDX. A constructor fills a fixed vertex table and triangle-index table. It expands them into
' a GPU vertex buffer holding one flat-shaded vertex per index, coloured by axis, and pairs that
' with a sequential 16-bit index buffer. Apply binds the topology and both buffers to a device
' context and stores that context; Draw then issues one indexed draw on it, so Apply must come
' before Draw. Creation and binding failures are written to the console and recorded in LastError
' instead of being thrown.
Imports SlimDX
Imports SlimDX.D3DCompiler
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

''' <summary>
''' Intended lifecycle: construct once for a device, then call Apply (optionally with another
''' context) followed by Draw. Construction can stop part-way without throwing, leaving buffers as
''' Nothing, so callers should check LastError afterwards. The GPU buffers are released by Dispose,
''' which is also hooked to the device's Disposing event when construction succeeds.
''' </summary>
Public Class UcsIcon
    Inherits IsDisposable
    '
    ' Summary:
    ' A ucs_icon object.
    '
    ' Remarks:
    ' Holds data to display the universal coordinates icon by rendering a simple
    ' 2D ucs Icon in 3D space.
    '
    Private _D3D11Device As Direct3D11.Device
    ''' <summary>
    ''' Context shared by Apply() and Draw. It starts as the device's immediate context and is
    ''' replaced by whatever non-null context Apply(context) last received, so later Draw calls go
    ''' to that context.
    ''' </summary>
    Private _D3D11Context As Direct3D11.DeviceContext
    ''' <summary>
    ''' Most recent status. The constructors and buffer builders set it on failure, and both Apply
    ''' overloads set it too. Apply(context) resets it to OK before delegating, and Apply() may
    ''' overwrite that at once with a buffer error.
    ''' </summary>
    Private _LastError As EngineResult = EngineResult.OK
    ''' <summary>
    ''' Template positions in unscaled icon units, 210 entries filled by GetData. CreateVertexBuffer
    ''' reads them through the index list, and the Arrow properties read entries 23, 93 and 163
    ''' directly, so reordering this list changes those properties.
    ''' </summary>
    Private _VertexList As List(Of Vector3)
    ''' <summary>
    ''' Triangle list over _VertexList in which every three consecutive entries form one triangle:
    ''' 1188 entries, 396 triangles, 132 per axis. The colour boundaries in CreateVertexBuffer
    ''' assume exactly this length and grouping.
    ''' </summary>
    Private _IndexList As List(Of Integer)
    ''' <summary>
    ''' Uniform multiplier for template positions. It is applied once when the vertex buffer is
    ''' filled and again in the Arrow properties, so the returned tip points match the rendered
    ''' geometry.
    ''' </summary>
    Private _Scale As Single
    ''' <summary>
    ''' GPU copy of the expanded mesh, with one PositionNormalColored per index entry rather than
    ''' per template vertex. Shared corners are duplicated so each triangle carries its own face
    ''' normal and axis colour.
    ''' </summary>
    Private _VertexBuffer As Direct3D11.Buffer
    ''' <summary>
    ''' Holds the values 0 through 1187 as 16-bit integers. It stays Nothing if vertex buffer
    ''' creation failed, because CreateIndexBuffer is then never reached.
    ''' </summary>
    Private _IndexBuffer As Direct3D11.Buffer
    ''' <summary>
    ''' Count passed to DrawIndexed. It becomes _IndexList.Count (1188) when CreateIndexBuffer runs
    ''' and stays 0 if construction stopped before that.
    ''' </summary>
    Private _IndexLength As Integer
    ''' <summary>
    ''' Latch shared by Apply and Draw. It is set on the first failed Apply so the console message
    ''' prints once per failure streak, and Draw skips drawing while it is set. Only Apply(context)
    ''' with a non-null context clears it.
    ''' </summary>
    Private _ApplyFailed As Boolean = False
    '
    ' Summary:
    ' Gets the vertex point of the ucs ArrowX.
    '
    Public ReadOnly Property ArrowX() As Vector3
        Get
            ' Entry 93 is the X cone tip (25,0,0), so a scale of 0.4 returns (10,0,0). This needs
            ' _VertexList, which is filled only when a constructor gets past the device check.
            Return Me._VertexList(93) * Me._Scale
        End Get
    End Property
    '
    ' Summary:
    ' Gets the vertex point of the ucs ArrowY.
    '
    Public ReadOnly Property ArrowY() As Vector3
        Get
            ' Entry 163 is the Y cone tip (0,25,0), scaled like the mesh; a scale of 2 gives
            ' (0,50,0).
            Return Me._VertexList(163) * Me._Scale
        End Get
    End Property
    '
    ' Summary:
    ' Gets the vertex point of the ucs ArrowZ.
    '
    Public ReadOnly Property ArrowZ() As Vector3
        Get
            ' Entry 23 is the Z cone tip (0,0,25), so all three Arrow points lie 25 scaled units
            ' from the origin along their axes.
            Return Me._VertexList(23) * Me._Scale
        End Get
    End Property
    '
    ' Summary:
    ' Get the vertex layout type.
    '
    Public ReadOnly Property Layout() As VertexLayout
        Get
            ' Constant value that must agree with the stride Apply passes and with the struct
            ' CreateVertexBuffer writes; all three name PositionNormalColored.
            Return VertexLayout.PositionNormalColored
        End Get
    End Property
    '
    ' Summary:
    ' Last error encountered.
    '
    Public ReadOnly Property LastError() As EngineResult
        Get
            ' Read-only view of _LastError. The constructors report failure only here and on the
            ' console, so check it after construction.
            Return _LastError
        End Get
    End Property
    '''''''''''''''
    ' CONSTRUCTOR '
    '''''''''''''''
    '
    ' Summary:
    ' Construct a new ucs_Icon object.
    '
    ' Exceptions:
    ' None.
    '
    Public Sub New(ByVal dX11Device As DX11Device, ByVal scale As Single)
        ' Master device must exist.
        If dX11Device Is Nothing Then
            ' Nothing else is initialised on this path: the device, context, lists and buffers all
            ' stay Nothing. Apply will later report InvalidVertexOrIndexBuffer, and the Arrow
            ' properties cannot be read.
            _LastError = EngineResult.InvalidDevice
            Console.WriteLine("UcsIcon.New: Invalid device.")
            Exit Sub
        End If
        ' Retrieve a reference to the one and only Direct3D device.
        _D3D11Device = dX11Device.D3D11Device
        ' Set immediate context.
        _D3D11Context = _D3D11Device.ImmediateContext
        ' Kept for the Arrow properties; the same value is also passed directly to
        ' CreateVertexBuffer below.
        _Scale = scale
        ' The color of the x, y, z coordinates.
        Dim colX As Vector3 = New Vector3(0.9, 0, 0)
        ' Each axis defaults to 0.9 intensity in its own channel (X in the first component, Y in
        ' the second, Z in the third), matching the cvx, cvy, cvz order CreateVertexBuffer
        ' expects.
        Dim colY As Vector3 = New Vector3(0, 0.9, 0)
        Dim colZ As Vector3 = New Vector3(0, 0, 0.9)
        ' Retrieve data buffers.
        GetData()
        ' Create the buffers for this object.
        If CreateVertexBuffer(scale, colX, colY, colZ) = False Then
            ' Returning here skips the Disposing registration; CreateVertexBuffer has already set
            ' LastError.
            Exit Sub
        End If
        ' Must run only after the vertex buffer exists, because the index buffer enumerates that
        ' buffer's expanded vertex order. It also sets _IndexLength.
        If CreateIndexBuffer() = False Then
            ' The vertex buffer already exists on this path, but the object is not registered with
            ' the device, so the device's Disposing event will not release it; an explicit Dispose
            ' still does.
            Exit Sub
        End If
        ' Register for disposing.
        AddHandler dX11Device.Disposing, AddressOf Me.Dispose
        ' Ok.
    End Sub
    '
    ' Summary:
    ' Construct a new ucs_Icon object.
    '
    ' Exceptions:
    ' None.
    '
    Public Sub New(ByVal dX11Device As DX11Device, ByVal scale As Single, ByVal colX As Color, ByVal colY As Color, ByVal colZ As Color)
        ' Master device must exist.
        If dX11Device Is Nothing Then
            _LastError = EngineResult.InvalidDevice
            Console.WriteLine("UcsIcon.New: Invalid device.")
            Exit Sub
        End If
        ' Retrieve a reference to the one and only Direct3D device.
        _D3D11Device = dX11Device.D3D11Device
        ' Set immediate context.
        _D3D11Context = _D3D11Device.ImmediateContext
        ' Same role as in the first constructor: stored for the Arrow properties and also passed
        ' to CreateVertexBuffer.
        _Scale = scale
        ' The color of the x, y, z coordinates.
        Dim cvx As Vector3 = New Vector3(colX.R / 255, colX.G / 255, colX.B / 255)
        Dim cvy As Vector3 = New Vector3(colY.R / 255, colY.G / 255, colY.B / 255)
        Dim cvz As Vector3 = New Vector3(colZ.R / 255, colZ.G / 255, colZ.B / 255)
        ' Retrieve data buffers.
        GetData()
        ' Create the buffers for this object.
        If CreateVertexBuffer(scale, cvx, cvy, cvz) = False Then
            ' On failure LastError is already VertexBufferCreationFailed, and the Disposing
            ' handler is not attached.
            Exit Sub
        End If
        If CreateIndexBuffer() = False Then
            ' Same early exit as in the first constructor: the vertex buffer remains allocated
            ' until Dispose is called explicitly.
            Exit Sub
        End If
        ' Register for disposing.
        AddHandler dX11Device.Disposing, AddressOf Me.Dispose
        ' Ok.
    End Sub
    ''''''''''''
    ' FUNCTION '
    ''''''''''''
    '
    ' Summary:
    ' Apply the ucs_Icon for rendering with the given context.
    ' Remarks:
    ' Use this function to prepare this object's data
    ' for a different context than the immediate device
    ' context.
    '
    Public Sub Apply(ByVal context As Direct3D11.DeviceContext)
        ' A null context is rejected before it can replace _D3D11Context, so the previously stored
        ' context stays in place, and Draw is suppressed through the latch set below.
        If context Is Nothing Then
            _LastError = EngineResult.InvalidContext
            ' Logs only once per failure streak, so repeated calls with Nothing (for example every
            ' frame) stay silent until a valid context clears the flag.
            If _ApplyFailed = False Then
                Console.WriteLine("UcsIcon.Apply: Invalid context.")
                _ApplyFailed = True
            End If
            Exit Sub
        End If
        ' A valid context clears both status values first, so the caller sees OK unless Apply()
        ' below finds missing buffers.
        _LastError = EngineResult.OK
        _ApplyFailed = False
        ' Stored for Draw, which issues its call on this context rather than on the immediate one.
        _D3D11Context = context
        ' Apply() checks the buffers and binds them to the context just stored.
        Apply()
    End Sub
    '
    ' Summary:
    ' Apply the ucs_Icon for rendering in the context.
    '
    Public Sub Apply()
        ' Or evaluates both tests. Either buffer being Nothing means construction stopped early,
        ' and neither buffer is ever created again after that.
        If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
            _LastError = EngineResult.InvalidVertexOrIndexBuffer
            ' Same once-only logging latch as in Apply(context). Setting _ApplyFailed here also
            ' turns Draw into a no-op.
            If _ApplyFailed = False Then
                Console.WriteLine("UcsIcon.Apply: Invalid vertex or index buffer.")
                _ApplyFailed = True
            End If
            Exit Sub
        End If
        ' Binds pipeline state only, with no draw here. Direct3D 11 keeps these bindings on the
        ' context until something rebinds slot 0 or the index buffer, so Draw should follow before
        ' other geometry is applied to the same context.
        With _D3D11Context
            ' Select the primitive's topology for the device context.
            .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
            ' Select the vertex and index buffer to use.
            .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, CustomVertex.StrideSize(VertexLayout.PositionNormalColored), 0))
            ' R16_UInt matches the UShort values CreateIndexBuffer writes, two bytes each; 1188
            ' indices occupy 2376 bytes read from offset 0.
            .InputAssembler.SetIndexBuffer(_IndexBuffer, SlimDX.DXGI.Format.R16_UInt, 0)
        End With
    End Sub
    '
    ' Summary:
    ' Draw the object.
    '
    Public Sub Draw()
        ' Only the latch from a failed Apply stops the draw. Draw binds nothing itself, so it
        ' relies on Apply having bound this icon's buffers to _D3D11Context. DrawIndexed then
        ' reads _IndexLength indices from index 0 with base vertex 0, covering all 396 triangles.
        If _ApplyFailed = True Then
            Exit Sub
        End If
        ' Draw the object.
        _D3D11Context.DrawIndexed(_IndexLength, 0, 0)
    End Sub
    '
    ' Summary:
    ' Create the vertex buffer for this object.
    '
    Private Function CreateVertexBuffer(ByVal scale As Single, ByVal cvx As Vector3, ByVal cvy As Vector3, ByVal cvz As Vector3) As Boolean
        ' The three corners of the current triangle. They are declared outside the loop so their
        ' Color fields persist between iterations: colour is assigned only at group boundaries,
        ' and every other triangle inherits it.
        Dim cv1 As CustomVertex.PositionNormalColored
        Dim cv2 As CustomVertex.PositionNormalColored
        Dim cv3 As CustomVertex.PositionNormalColored
        '
        ' Calculate vertex normals for each triangle.
        ' Set each vertex color by embedded value.
        '
        Dim Count As Integer
        ' Number of colour groups entered so far. It starts at 0, and ColorCount(ColorIndex) is
        ' the index position where the next group begins.
        Dim ColorIndex As Integer
        ' Index positions where each axis's 396 entries start. The last value, 1188, equals
        ' _IndexList.Count and is never reached because the last i is 1185, so
        ' ColorCount(ColorIndex) stays in range after the third group begins.
        Dim ColorCount() As Integer = {0, 396, 792, 1188}
        ' Order follows the index list, which defines the Z arrow first, then X, then Y. Entry 0
        ' is therefore cvz, even though the parameters arrive in x, y, z order.
        Dim Color() As Vector3 = {cvz, cvx, cvy}
        '
        ' Calculate the size of the buffer.
        ' sizeof(PositionNormalColored) * _IndexList.Count
        '
        Dim byteSize As Long = _IndexList.Count * Marshal.SizeOf(GetType(CustomVertex.PositionNormalColored))
        ' Fill the vertex buffer description.
        Dim desc As BufferDescription = New BufferDescription()
        ' Sized per index entry rather than per template vertex because every index becomes its
        ' own vertex: 1188 times the struct size.
        desc.SizeInBytes = byteSize
        ' Default usage with no CPU access means the contents are fixed at creation from the
        ' stream, so changing the geometry or colours requires building a new buffer.
        desc.Usage = ResourceUsage.Default
        desc.BindFlags = BindFlags.VertexBuffer
        desc.CpuAccessFlags = CpuAccessFlags.None
        desc.OptionFlags = ResourceOptionFlags.None
        '
        ' Fill the vertex buffer with data.
        '
        ' Create a datastream.
        Dim vertexStream As DataStream = Nothing
        ' Everything from stream allocation to buffer creation is guarded. Any exception becomes a
        ' False return, and Finally releases the stream on both paths.
        Try
            ' Retreive a datastream buffer to fill.
            vertexStream = New DataStream(byteSize, True, True)
            ' Set the initial position.
            vertexStream.Position = 0
            ' Walks the index list one triangle at a time (i = 0, 3, …, 1185) and emits three
            ' vertices per step, so buffer vertex k corresponds to index entry k.
            ' CreateIndexBuffer depends on this one-to-one order.
            For i = 0 To _IndexList.Count - 1 Step 3
                ' Trace: at i=0, ColorCount(0) matches, so ColorIndex becomes 1 and Color(0)=cvz
                ' is used. At i=396 the X group starts with Color(1)=cvx, and at i=792 the Y group
                ' starts with Color(2)=cvy.
                If i = ColorCount(ColorIndex) Then
                    ColorIndex += 1
                    cv1.Color = Color(ColorIndex - 1)
                    cv2.Color = Color(ColorIndex - 1)
                    cv3.Color = Color(ColorIndex - 1)
                End If
                ' Positions are looked up through the index list and scaled here, so the GPU
                ' buffer already holds scaled coordinates; neither Apply nor Draw applies any
                ' further scaling.
                cv1.Position = _VertexList(_IndexList(i)) * scale
                cv2.Position = _VertexList(_IndexList(i + 1)) * scale
                cv3.Position = _VertexList(_IndexList(i + 2)) * scale
                ' Edge vectors from corner 1. The winding of the index triple decides which way
                ' the cross product below points.
                Dim A As Vector3 = Vector3.Subtract(cv2.Position, cv1.Position)
                Dim B As Vector3 = Vector3.Subtract(cv3.Position, cv1.Position)
                ' Flat shading gives all three corners one face normal. Scaling every position by
                ' s multiplies the cross product by s², so the direction does not depend on the
                ' sign or size of the scale, while a scale of 0 makes the cross product zero.
                ' Example: triangle (0,1,2) of the Z cone base has A=(0.845,−0.122,0) and
                ' B=(0,−3,0), giving (0,0,−2.536), which normalises to (0,0,−1), facing back
                ' toward the origin.
                cv1.Normal = Vector3.Normalize(Vector3.Cross(A, B))
                cv2.Normal = cv1.Normal
                cv3.Normal = cv1.Normal
                ' Write the stream.
                vertexStream.Write(cv1)
                vertexStream.Write(cv2)
                vertexStream.Write(cv3)
            Next
            ' Reset the stream position; we'll need it again when setting the buffer initial values.
            vertexStream.Position = 0
            ' Create the buffer on the device.
            _VertexBuffer = New Direct3D11.Buffer(_D3D11Device, vertexStream, desc)
            ' The stream is closed here and disposed again in Finally, which covers both the
            ' success and the exception paths. Direct3D copies the initial data when the buffer is
            ' created, so the stream is not needed afterwards.
            vertexStream.Close()
            ' Ok.
            Return True
        Catch e As Exception
            ' Any failure lands here, including the device rejecting the description. The
            ' constructor then stops before building the index buffer.
            _LastError = EngineResult.VertexBufferCreationFailed
            Console.WriteLine("UcsIcon.CreateVertexBuffer: Error: " + e.ToString)
            ' False makes the calling constructor return early, without registering for the
            ' device's Disposing event.
            Return False
        Finally
            ' Dispose the data-stream.
            If vertexStream IsNot Nothing Then
                vertexStream.Dispose()
            End If
        End Try
    End Function
    '
    ' Summary:
    ' Create the index buffer for this object.
    '
    Private Function CreateIndexBuffer() As Boolean
        ' Initialize the index count.
        _IndexLength = _IndexList.Count
        '
        ' Calculate the size of the buffer.
        ' sizeof(ushort) * _IndexLength
        '
        Dim byteSize As Long = _IndexLength * Marshal.SizeOf(GetType(UShort))
        ' Fill the index buffer description.
        Dim desc As BufferDescription = New BufferDescription()
        ' 1188 indices at 2 bytes each give 2376 bytes. The UShort size matches the R16_UInt
        ' format bound in Apply.
        desc.SizeInBytes = byteSize
        ' Same fixed-content, no-CPU-access usage as the vertex buffer.
        desc.Usage = ResourceUsage.Default
        desc.BindFlags = BindFlags.IndexBuffer
        desc.CpuAccessFlags = CpuAccessFlags.None
        desc.OptionFlags = ResourceOptionFlags.None
        '
        ' Fill the index buffer with data.
        '
        ' Create a datastream.
        Dim indexStream As DataStream = Nothing
        ' Same guarded pattern as CreateVertexBuffer: any exception becomes a False return, and
        ' Finally disposes the stream.
        Try
            ' Retreive a datastream buffer to fill.
            indexStream = New DataStream(byteSize, True, True)
            ' Set the initial position.
            indexStream.Position = 0
            ' Writes the loop counter, not _IndexList(i). The vertex buffer already stores
            ' vertices in index order, so this buffer holds the identity sequence 0 through 1187.
            For i = 0 To _IndexList.Count - 1
                ' Values above 65535 do not fit the 16-bit format, so the expanded index count
                ' must stay at or below 65536.
                indexStream.Write(CUShort(i))
            Next
            ' Reset the stream position; we'll need it again when setting the buffer initial values.
            indexStream.Position = 0
            ' Create the buffer on the device.
            _IndexBuffer = New Direct3D11.Buffer(_D3D11Device, indexStream, desc)
            ' Direct3D holds its own copy of the index data from here on; Finally disposes the
            ' stream again on either path.
            indexStream.Close()
            ' Ok.
            Return True
        Catch e As Exception
            ' The vertex buffer stays allocated on this path and is released only by Dispose.
            _LastError = EngineResult.IndexBufferCreationFailed
            Console.WriteLine("UcsIcon.CreateIndexBuffer: Error: " + e.ToString)
            Return False
        Finally
            ' Dispose the data-stream.
            If indexStream IsNot Nothing Then
                indexStream.Dispose()
            End If
        End Try
    End Function
    '
    ' Summary:
    ' Retrieve data buffers.
    '
    Private Sub GetData()
        '
        ' Icon vertex list.
        '
        _VertexList = New List(Of Vector3)
        ' Entries 0–22, all with z=15, form the Z cone's base. 22 rim points lie at radius 3,
        ' starting at (0,3,15), and entry 2 is the centre.
        _VertexList.Add(New Vector3(0F, 3F, 15F))
        _VertexList.Add(New Vector3(0.8452091F, 2.878475F, 15F))
        ' Centre of the Z cone base and hub of its triangle fan. It sits among the rim points, so
        ' the rim order skips from entry 1 to entry 3.
        _VertexList.Add(New Vector3(0F, 0F, 15F))
        _VertexList.Add(New Vector3(1.621926F, 2.523758F, 15F))
        _VertexList.Add(New Vector3(2.267247F, 1.964583F, 15F))
        _VertexList.Add(New Vector3(2.728895F, 1.246247F, 15F))
        _VertexList.Add(New Vector3(2.969462F, 0.426959F, 15F))
        _VertexList.Add(New Vector3(2.969462F, -0.426959F, 15F))
        _VertexList.Add(New Vector3(2.728895F, -1.246247F, 15F))
        _VertexList.Add(New Vector3(2.267247F, -1.964583F, 15F))
        _VertexList.Add(New Vector3(1.621926F, -2.523758F, 15F))
        _VertexList.Add(New Vector3(0.8452091F, -2.878475F, 15F))
        _VertexList.Add(New Vector3(0F, -3F, 15F))
        _VertexList.Add(New Vector3(-0.8452091F, -2.878475F, 15F))
        _VertexList.Add(New Vector3(-1.621926F, -2.523758F, 15F))
        _VertexList.Add(New Vector3(-2.267247F, -1.964583F, 15F))
        _VertexList.Add(New Vector3(-2.728895F, -1.246247F, 15F))
        _VertexList.Add(New Vector3(-2.969462F, -0.426959F, 15F))
        _VertexList.Add(New Vector3(-2.969462F, 0.426959F, 15F))
        _VertexList.Add(New Vector3(-2.728895F, 1.246247F, 15F))
        _VertexList.Add(New Vector3(-2.267247F, 1.964583F, 15F))
        _VertexList.Add(New Vector3(-1.621926F, 2.523758F, 15F))
        _VertexList.Add(New Vector3(-0.8452091F, 2.878475F, 15F))
        ' Entry 23 is the Z cone tip at z=25, the point ArrowZ returns.
        _VertexList.Add(New Vector3(0F, 0F, 25F))
        ' Entries 24–46 are the Z shaft's bottom ring, radius 1 in the z=0 plane, with its centre
        ' at entry 26.
        _VertexList.Add(New Vector3(0F, 1F, 0F))
        _VertexList.Add(New Vector3(0.2817364F, 0.9594917F, 0F))
        ' Entry 26, the origin, is the hub of the shaft's bottom-cap fan.
        _VertexList.Add(New Vector3(0F, 0F, 0F))
        _VertexList.Add(New Vector3(0.5406418F, 0.8412523F, 0F))
        _VertexList.Add(New Vector3(0.7557487F, 0.6548615F, 0F))
        _VertexList.Add(New Vector3(0.9096317F, 0.4154158F, 0F))
        _VertexList.Add(New Vector3(0.9898205F, 0.1423197F, 0F))
        _VertexList.Add(New Vector3(0.9898205F, -0.1423197F, 0F))
        _VertexList.Add(New Vector3(0.9096317F, -0.4154158F, 0F))
        _VertexList.Add(New Vector3(0.7557487F, -0.6548615F, 0F))
        _VertexList.Add(New Vector3(0.5406418F, -0.8412523F, 0F))
        _VertexList.Add(New Vector3(0.2817364F, -0.9594917F, 0F))
        _VertexList.Add(New Vector3(0F, -1F, 0F))
        _VertexList.Add(New Vector3(-0.2817364F, -0.9594917F, 0F))
        _VertexList.Add(New Vector3(-0.5406418F, -0.8412523F, 0F))
        _VertexList.Add(New Vector3(-0.7557487F, -0.6548615F, 0F))
        _VertexList.Add(New Vector3(-0.9096317F, -0.4154158F, 0F))
        _VertexList.Add(New Vector3(-0.9898205F, -0.1423197F, 0F))
        _VertexList.Add(New Vector3(-0.9898205F, 0.1423197F, 0F))
        _VertexList.Add(New Vector3(-0.9096317F, 0.4154158F, 0F))
        _VertexList.Add(New Vector3(-0.7557487F, 0.6548615F, 0F))
        _VertexList.Add(New Vector3(-0.5406418F, 0.8412523F, 0F))
        _VertexList.Add(New Vector3(-0.2817364F, 0.9594917F, 0F))
        ' Entries 47–68 are the same radius-1 ring at z=15, listed the opposite way round and
        ' starting one step earlier, so the wall triangles must pair points by position rather
        ' than by offset.
        _VertexList.Add(New Vector3(-0.2817364F, 0.9594917F, 15F))
        _VertexList.Add(New Vector3(0F, 1F, 15F))
        _VertexList.Add(New Vector3(-0.5406418F, 0.8412523F, 15F))
        _VertexList.Add(New Vector3(-0.7557487F, 0.6548615F, 15F))
        _VertexList.Add(New Vector3(-0.9096317F, 0.4154158F, 15F))
        _VertexList.Add(New Vector3(-0.9898205F, 0.1423197F, 15F))
        _VertexList.Add(New Vector3(-0.9898205F, -0.1423197F, 15F))
        _VertexList.Add(New Vector3(-0.9096317F, -0.4154158F, 15F))
        _VertexList.Add(New Vector3(-0.7557487F, -0.6548615F, 15F))
        _VertexList.Add(New Vector3(-0.5406418F, -0.8412523F, 15F))
        _VertexList.Add(New Vector3(-0.2817364F, -0.9594917F, 15F))
        _VertexList.Add(New Vector3(0F, -1F, 15F))
        _VertexList.Add(New Vector3(0.2817364F, -0.9594917F, 15F))
        _VertexList.Add(New Vector3(0.5406418F, -0.8412523F, 15F))
        _VertexList.Add(New Vector3(0.7557487F, -0.6548615F, 15F))
        _VertexList.Add(New Vector3(0.9096317F, -0.4154158F, 15F))
        _VertexList.Add(New Vector3(0.9898205F, -0.1423197F, 15F))
        _VertexList.Add(New Vector3(0.9898205F, 0.1423197F, 15F))
        _VertexList.Add(New Vector3(0.9096317F, 0.4154158F, 15F))
        _VertexList.Add(New Vector3(0.7557487F, 0.6548615F, 15F))
        _VertexList.Add(New Vector3(0.5406418F, 0.8412523F, 15F))
        _VertexList.Add(New Vector3(0.2817364F, 0.9594917F, 15F))
        ' Entry 69 is the centre of the shaft's top cap. It has the same position as entry 2, but
        ' the two stay separate entries in separate fans.
        _VertexList.Add(New Vector3(0F, 0F, 15F))
        ' Entries 70–92 are the X cone base in the x=15 plane, radius 3, with its centre at entry
        ' 72. Components near 1E-16 are effectively zero.
        _VertexList.Add(New Vector3(15F, 3F, 0F))
        _VertexList.Add(New Vector3(15F, 2.878475F, 0.8452094F))
        _VertexList.Add(New Vector3(15F, 0F, 4.440892E-16F))
        _VertexList.Add(New Vector3(15F, 2.523758F, 1.621927F))
        _VertexList.Add(New Vector3(15F, 1.964583F, 2.267247F))
        _VertexList.Add(New Vector3(15F, 1.246247F, 2.728895F))
        _VertexList.Add(New Vector3(15F, 0.426959F, 2.969462F))
        _VertexList.Add(New Vector3(15F, -0.426959F, 2.969462F))
        _VertexList.Add(New Vector3(15F, -1.246247F, 2.728895F))
        _VertexList.Add(New Vector3(15F, -1.964583F, 2.267247F))
        _VertexList.Add(New Vector3(15F, -2.523758F, 1.621927F))
        _VertexList.Add(New Vector3(15F, -2.878475F, 0.8452094F))
        _VertexList.Add(New Vector3(15F, -3F, -3.673819E-16F))
        _VertexList.Add(New Vector3(15F, -2.878475F, -0.8452094F))
        _VertexList.Add(New Vector3(15F, -2.523758F, -1.621927F))
        _VertexList.Add(New Vector3(15F, -1.964583F, -2.267247F))
        _VertexList.Add(New Vector3(15F, -1.246247F, -2.728895F))
        _VertexList.Add(New Vector3(15F, -0.426959F, -2.969462F))
        _VertexList.Add(New Vector3(15F, 0.426959F, -2.969462F))
        _VertexList.Add(New Vector3(15F, 1.246247F, -2.728895F))
        _VertexList.Add(New Vector3(15F, 1.964583F, -2.267247F))
        _VertexList.Add(New Vector3(15F, 2.523758F, -1.621927F))
        _VertexList.Add(New Vector3(15F, 2.878475F, -0.8452094F))
        ' Entry 93 is the X cone tip (25,0,0), returned by ArrowX.
        _VertexList.Add(New Vector3(25F, 0F, 0F))
        ' Entries 94–116 are the X shaft's ring of radius 1 in the x=0 plane, with its centre at
        ' entry 96; entry 94 repeats the position of entry 24.
        _VertexList.Add(New Vector3(0F, 1F, 0F))
        _VertexList.Add(New Vector3(0F, 0.9594917F, 0.2817365F))
        _VertexList.Add(New Vector3(0F, 0F, 2.220446E-16F))
        _VertexList.Add(New Vector3(0F, 0.8412523F, 0.5406422F))
        _VertexList.Add(New Vector3(0F, 0.6548615F, 0.7557491F))
        _VertexList.Add(New Vector3(0F, 0.4154158F, 0.9096317F))
        _VertexList.Add(New Vector3(0F, 0.1423197F, 0.9898208F))
        _VertexList.Add(New Vector3(0F, -0.1423197F, 0.9898208F))
        _VertexList.Add(New Vector3(0F, -0.4154158F, 0.9096317F))
        _VertexList.Add(New Vector3(0F, -0.6548615F, 0.7557491F))
        _VertexList.Add(New Vector3(0F, -0.8412523F, 0.5406422F))
        _VertexList.Add(New Vector3(0F, -0.9594917F, 0.2817365F))
        _VertexList.Add(New Vector3(0F, -1F, -1.224606E-16F))
        _VertexList.Add(New Vector3(0F, -0.9594917F, -0.2817365F))
        _VertexList.Add(New Vector3(0F, -0.8412523F, -0.5406422F))
        _VertexList.Add(New Vector3(0F, -0.6548615F, -0.7557491F))
        _VertexList.Add(New Vector3(0F, -0.4154158F, -0.9096317F))
        _VertexList.Add(New Vector3(0F, -0.1423197F, -0.9898208F))
        _VertexList.Add(New Vector3(0F, 0.1423197F, -0.9898208F))
        _VertexList.Add(New Vector3(0F, 0.4154158F, -0.9096317F))
        _VertexList.Add(New Vector3(0F, 0.6548615F, -0.7557491F))
        _VertexList.Add(New Vector3(0F, 0.8412523F, -0.5406422F))
        _VertexList.Add(New Vector3(0F, 0.9594917F, -0.2817365F))
        ' Entries 117–138 are the same ring at x=15, listed the opposite way round, like the Z
        ' shaft's upper ring.
        _VertexList.Add(New Vector3(15F, 0.9594917F, -0.2817365F))
        _VertexList.Add(New Vector3(15F, 1F, 0F))
        _VertexList.Add(New Vector3(15F, 0.8412523F, -0.5406422F))
        _VertexList.Add(New Vector3(15F, 0.6548615F, -0.7557491F))
        _VertexList.Add(New Vector3(15F, 0.4154158F, -0.9096317F))
        _VertexList.Add(New Vector3(15F, 0.1423197F, -0.9898208F))
        _VertexList.Add(New Vector3(15F, -0.1423197F, -0.9898208F))
        _VertexList.Add(New Vector3(15F, -0.4154158F, -0.9096317F))
        _VertexList.Add(New Vector3(15F, -0.6548615F, -0.7557491F))
        _VertexList.Add(New Vector3(15F, -0.8412523F, -0.5406422F))
        _VertexList.Add(New Vector3(15F, -0.9594917F, -0.2817365F))
        _VertexList.Add(New Vector3(15F, -1F, -1.224606E-16F))
        _VertexList.Add(New Vector3(15F, -0.9594917F, 0.2817365F))
        _VertexList.Add(New Vector3(15F, -0.8412523F, 0.5406422F))
        _VertexList.Add(New Vector3(15F, -0.6548615F, 0.7557491F))
        _VertexList.Add(New Vector3(15F, -0.4154158F, 0.9096317F))
        _VertexList.Add(New Vector3(15F, -0.1423197F, 0.9898208F))
        _VertexList.Add(New Vector3(15F, 0.1423197F, 0.9898208F))
        _VertexList.Add(New Vector3(15F, 0.4154158F, 0.9096317F))
        _VertexList.Add(New Vector3(15F, 0.6548615F, 0.7557491F))
        _VertexList.Add(New Vector3(15F, 0.8412523F, 0.5406422F))
        _VertexList.Add(New Vector3(15F, 0.9594917F, 0.2817365F))
        ' Entry 139 is the top-cap centre of the X shaft, at the same place as the X cone base
        ' centre, entry 72.
        _VertexList.Add(New Vector3(15F, 0F, 6.661338E-16F))
        ' Entries 140–162 are the Y cone base in the y=15 plane, radius 3, with its centre at
        ' entry 142.
        _VertexList.Add(New Vector3(3F, 15F, 0F))
        _VertexList.Add(New Vector3(2.878475F, 15F, 0.8452094F))
        _VertexList.Add(New Vector3(-3.108624E-15F, 15F, 4.440892E-16F))
        _VertexList.Add(New Vector3(2.523758F, 15F, 1.621927F))
        _VertexList.Add(New Vector3(1.964584F, 15F, 2.267247F))
        _VertexList.Add(New Vector3(1.246247F, 15F, 2.728895F))
        _VertexList.Add(New Vector3(0.4269587F, 15F, 2.969462F))
        _VertexList.Add(New Vector3(-0.4269587F, 15F, 2.969462F))
        _VertexList.Add(New Vector3(-1.246247F, 15F, 2.728895F))
        _VertexList.Add(New Vector3(-1.964584F, 15F, 2.267247F))
        _VertexList.Add(New Vector3(-2.523758F, 15F, 1.621927F))
        _VertexList.Add(New Vector3(-2.878475F, 15F, 0.8452094F))
        _VertexList.Add(New Vector3(-3F, 15F, -3.673819E-16F))
        _VertexList.Add(New Vector3(-2.878475F, 15F, -0.8452094F))
        _VertexList.Add(New Vector3(-2.523758F, 15F, -1.621927F))
        _VertexList.Add(New Vector3(-1.964584F, 15F, -2.267247F))
        _VertexList.Add(New Vector3(-1.246247F, 15F, -2.728895F))
        _VertexList.Add(New Vector3(-0.4269587F, 15F, -2.969462F))
        _VertexList.Add(New Vector3(0.4269587F, 15F, -2.969462F))
        _VertexList.Add(New Vector3(1.246247F, 15F, -2.728895F))
        _VertexList.Add(New Vector3(1.964584F, 15F, -2.267247F))
        _VertexList.Add(New Vector3(2.523758F, 15F, -1.621927F))
        _VertexList.Add(New Vector3(2.878475F, 15F, -0.8452094F))
        ' Entry 163 is the Y cone tip (0,25,0), returned by ArrowY.
        _VertexList.Add(New Vector3(0F, 25F, 0F))
        ' Entries 164–186 are the Y shaft's ring of radius 1 in the y=0 plane, with its centre at
        ' entry 166.
        _VertexList.Add(New Vector3(1F, 0F, 0F))
        _VertexList.Add(New Vector3(0.9594918F, 0F, 0.2817365F))
        _VertexList.Add(New Vector3(-2.220446E-16F, 0F, 2.220446E-16F))
        _VertexList.Add(New Vector3(0.8412526F, 0F, 0.5406422F))
        _VertexList.Add(New Vector3(0.6548613F, 0F, 0.7557491F))
        _VertexList.Add(New Vector3(0.4154158F, 0F, 0.9096317F))
        _VertexList.Add(New Vector3(0.1423196F, 0F, 0.9898208F))
        _VertexList.Add(New Vector3(-0.1423196F, 0F, 0.9898208F))
        _VertexList.Add(New Vector3(-0.4154158F, 0F, 0.9096317F))
        _VertexList.Add(New Vector3(-0.6548613F, 0F, 0.7557491F))
        _VertexList.Add(New Vector3(-0.8412526F, 0F, 0.5406422F))
        _VertexList.Add(New Vector3(-0.9594918F, 0F, 0.2817365F))
        _VertexList.Add(New Vector3(-1F, 0F, -1.224606E-16F))
        _VertexList.Add(New Vector3(-0.9594918F, 0F, -0.2817365F))
        _VertexList.Add(New Vector3(-0.8412526F, 0F, -0.5406422F))
        _VertexList.Add(New Vector3(-0.6548613F, 0F, -0.7557491F))
        _VertexList.Add(New Vector3(-0.4154158F, 0F, -0.9096317F))
        _VertexList.Add(New Vector3(-0.1423196F, 0F, -0.9898208F))
        _VertexList.Add(New Vector3(0.1423196F, 0F, -0.9898208F))
        _VertexList.Add(New Vector3(0.4154158F, 0F, -0.9096317F))
        _VertexList.Add(New Vector3(0.6548613F, 0F, -0.7557491F))
        _VertexList.Add(New Vector3(0.8412526F, 0F, -0.5406422F))
        _VertexList.Add(New Vector3(0.9594918F, 0F, -0.2817365F))
        ' Entries 187–208 are the same ring at y=15, listed the opposite way round.
        _VertexList.Add(New Vector3(0.9594918F, 15F, -0.2817365F))
        _VertexList.Add(New Vector3(1F, 15F, 0F))
        _VertexList.Add(New Vector3(0.8412526F, 15F, -0.5406422F))
        _VertexList.Add(New Vector3(0.6548613F, 15F, -0.7557491F))
        _VertexList.Add(New Vector3(0.4154158F, 15F, -0.9096317F))
        _VertexList.Add(New Vector3(0.1423196F, 15F, -0.9898208F))
        _VertexList.Add(New Vector3(-0.1423196F, 15F, -0.9898208F))
        _VertexList.Add(New Vector3(-0.4154158F, 15F, -0.9096317F))
        _VertexList.Add(New Vector3(-0.6548613F, 15F, -0.7557491F))
        _VertexList.Add(New Vector3(-0.8412526F, 15F, -0.5406422F))
        _VertexList.Add(New Vector3(-0.9594918F, 15F, -0.2817365F))
        _VertexList.Add(New Vector3(-1F, 15F, -1.224606E-16F))
        _VertexList.Add(New Vector3(-0.9594918F, 15F, 0.2817365F))
        _VertexList.Add(New Vector3(-0.8412526F, 15F, 0.5406422F))
        _VertexList.Add(New Vector3(-0.6548613F, 15F, 0.7557491F))
        _VertexList.Add(New Vector3(-0.4154158F, 15F, 0.9096317F))
        _VertexList.Add(New Vector3(-0.1423196F, 15F, 0.9898208F))
        _VertexList.Add(New Vector3(0.1423196F, 15F, 0.9898208F))
        _VertexList.Add(New Vector3(0.4154158F, 15F, 0.9096317F))
        _VertexList.Add(New Vector3(0.6548613F, 15F, 0.7557491F))
        _VertexList.Add(New Vector3(0.8412526F, 15F, 0.5406422F))
        _VertexList.Add(New Vector3(0.9594918F, 15F, 0.2817365F))
        ' Entry 209 is the top-cap centre of the Y shaft. It is the last entry, so valid indices
        ' run from 0 to 209.
        _VertexList.Add(New Vector3(4.440892E-16F, 15F, 6.661338E-16F))
        '
        ' Icon index list.
        '
        _IndexList = New List(Of Integer)
        ' Z arrow, the first of three 396-entry groups coloured in CreateVertexBuffer. It opens
        ' with the cone base fan: 22 triangles, each joining two neighbouring rim points with hub
        ' 2, from (0,1,2) to (22,0,2), which closes the circle.
        _IndexList.Add(0)
        _IndexList.Add(1)
        _IndexList.Add(2)
        _IndexList.Add(1)
        _IndexList.Add(3)
        _IndexList.Add(2)
        _IndexList.Add(3)
        _IndexList.Add(4)
        _IndexList.Add(2)
        _IndexList.Add(4)
        _IndexList.Add(5)
        _IndexList.Add(2)
        _IndexList.Add(5)
        _IndexList.Add(6)
        _IndexList.Add(2)
        _IndexList.Add(6)
        _IndexList.Add(7)
        _IndexList.Add(2)
        _IndexList.Add(7)
        _IndexList.Add(8)
        _IndexList.Add(2)
        _IndexList.Add(8)
        _IndexList.Add(9)
        _IndexList.Add(2)
        _IndexList.Add(9)
        _IndexList.Add(10)
        _IndexList.Add(2)
        _IndexList.Add(10)
        _IndexList.Add(11)
        _IndexList.Add(2)
        _IndexList.Add(11)
        _IndexList.Add(12)
        _IndexList.Add(2)
        _IndexList.Add(12)
        _IndexList.Add(13)
        _IndexList.Add(2)
        _IndexList.Add(13)
        _IndexList.Add(14)
        _IndexList.Add(2)
        _IndexList.Add(14)
        _IndexList.Add(15)
        _IndexList.Add(2)
        _IndexList.Add(15)
        _IndexList.Add(16)
        _IndexList.Add(2)
        _IndexList.Add(16)
        _IndexList.Add(17)
        _IndexList.Add(2)
        _IndexList.Add(17)
        _IndexList.Add(18)
        _IndexList.Add(2)
        _IndexList.Add(18)
        _IndexList.Add(19)
        _IndexList.Add(2)
        _IndexList.Add(19)
        _IndexList.Add(20)
        _IndexList.Add(2)
        _IndexList.Add(20)
        _IndexList.Add(21)
        _IndexList.Add(2)
        _IndexList.Add(21)
        _IndexList.Add(22)
        _IndexList.Add(2)
        _IndexList.Add(22)
        _IndexList.Add(0)
        _IndexList.Add(2)
        ' Z cone sides: 22 triangles from tip 23 to neighbouring rim points, walking the rim from
        ' (23,0,22) back to (23,3,1) and (1,0,23). For (23,0,22), A=(0,3,−10) and
        ' B=(−0.845,2.878,−10) give a cross product of about (−1.22,8.45,2.54), pointing away from
        ' the axis and toward the tip.
        _IndexList.Add(23)
        _IndexList.Add(0)
        _IndexList.Add(22)
        _IndexList.Add(23)
        _IndexList.Add(22)
        _IndexList.Add(21)
        _IndexList.Add(23)
        _IndexList.Add(21)
        _IndexList.Add(20)
        _IndexList.Add(23)
        _IndexList.Add(20)
        _IndexList.Add(19)
        _IndexList.Add(23)
        _IndexList.Add(19)
        _IndexList.Add(18)
        _IndexList.Add(23)
        _IndexList.Add(18)
        _IndexList.Add(17)
        _IndexList.Add(23)
        _IndexList.Add(17)
        _IndexList.Add(16)
        _IndexList.Add(23)
        _IndexList.Add(16)
        _IndexList.Add(15)
        _IndexList.Add(23)
        _IndexList.Add(15)
        _IndexList.Add(14)
        _IndexList.Add(23)
        _IndexList.Add(14)
        _IndexList.Add(13)
        _IndexList.Add(23)
        _IndexList.Add(13)
        _IndexList.Add(12)
        _IndexList.Add(23)
        _IndexList.Add(12)
        _IndexList.Add(11)
        _IndexList.Add(23)
        _IndexList.Add(11)
        _IndexList.Add(10)
        _IndexList.Add(23)
        _IndexList.Add(10)
        _IndexList.Add(9)
        _IndexList.Add(23)
        _IndexList.Add(9)
        _IndexList.Add(8)
        _IndexList.Add(23)
        _IndexList.Add(8)
        _IndexList.Add(7)
        _IndexList.Add(23)
        _IndexList.Add(7)
        _IndexList.Add(6)
        _IndexList.Add(23)
        _IndexList.Add(6)
        _IndexList.Add(5)
        _IndexList.Add(23)
        _IndexList.Add(5)
        _IndexList.Add(4)
        _IndexList.Add(23)
        _IndexList.Add(4)
        _IndexList.Add(3)
        _IndexList.Add(23)
        _IndexList.Add(3)
        _IndexList.Add(1)
        _IndexList.Add(1)
        _IndexList.Add(0)
        _IndexList.Add(23)
        ' Z shaft bottom cap: a 22-triangle fan around hub 26, from (24,25,26) to (46,24,26).
        _IndexList.Add(24)
        _IndexList.Add(25)
        _IndexList.Add(26)
        _IndexList.Add(25)
        _IndexList.Add(27)
        _IndexList.Add(26)
        _IndexList.Add(27)
        _IndexList.Add(28)
        _IndexList.Add(26)
        _IndexList.Add(28)
        _IndexList.Add(29)
        _IndexList.Add(26)
        _IndexList.Add(29)
        _IndexList.Add(30)
        _IndexList.Add(26)
        _IndexList.Add(30)
        _IndexList.Add(31)
        _IndexList.Add(26)
        _IndexList.Add(31)
        _IndexList.Add(32)
        _IndexList.Add(26)
        _IndexList.Add(32)
        _IndexList.Add(33)
        _IndexList.Add(26)
        _IndexList.Add(33)
        _IndexList.Add(34)
        _IndexList.Add(26)
        _IndexList.Add(34)
        _IndexList.Add(35)
        _IndexList.Add(26)
        _IndexList.Add(35)
        _IndexList.Add(36)
        _IndexList.Add(26)
        _IndexList.Add(36)
        _IndexList.Add(37)
        _IndexList.Add(26)
        _IndexList.Add(37)
        _IndexList.Add(38)
        _IndexList.Add(26)
        _IndexList.Add(38)
        _IndexList.Add(39)
        _IndexList.Add(26)
        _IndexList.Add(39)
        _IndexList.Add(40)
        _IndexList.Add(26)
        _IndexList.Add(40)
        _IndexList.Add(41)
        _IndexList.Add(26)
        _IndexList.Add(41)
        _IndexList.Add(42)
        _IndexList.Add(26)
        _IndexList.Add(42)
        _IndexList.Add(43)
        _IndexList.Add(26)
        _IndexList.Add(43)
        _IndexList.Add(44)
        _IndexList.Add(26)
        _IndexList.Add(44)
        _IndexList.Add(45)
        _IndexList.Add(26)
        _IndexList.Add(45)
        _IndexList.Add(46)
        _IndexList.Add(26)
        _IndexList.Add(46)
        _IndexList.Add(24)
        _IndexList.Add(26)
        ' Z shaft wall: 44 triangles, two for each quad between the bottom ring (24–46) and the
        ' top ring (47–68), starting with (47,48,24) and (47,24,46).
        _IndexList.Add(47)
        _IndexList.Add(48)
        _IndexList.Add(24)
        _IndexList.Add(47)
        _IndexList.Add(24)
        _IndexList.Add(46)
        _IndexList.Add(49)
        _IndexList.Add(47)
        _IndexList.Add(46)
        _IndexList.Add(49)
        _IndexList.Add(46)
        _IndexList.Add(45)
        _IndexList.Add(50)
        _IndexList.Add(49)
        _IndexList.Add(45)
        _IndexList.Add(50)
        _IndexList.Add(45)
        _IndexList.Add(44)
        _IndexList.Add(51)
        _IndexList.Add(50)
        _IndexList.Add(44)
        _IndexList.Add(51)
        _IndexList.Add(44)
        _IndexList.Add(43)
        _IndexList.Add(52)
        _IndexList.Add(51)
        _IndexList.Add(43)
        _IndexList.Add(52)
        _IndexList.Add(43)
        _IndexList.Add(42)
        _IndexList.Add(53)
        _IndexList.Add(52)
        _IndexList.Add(42)
        _IndexList.Add(53)
        _IndexList.Add(42)
        _IndexList.Add(41)
        _IndexList.Add(54)
        _IndexList.Add(53)
        _IndexList.Add(41)
        _IndexList.Add(54)
        _IndexList.Add(41)
        _IndexList.Add(40)
        _IndexList.Add(55)
        _IndexList.Add(54)
        _IndexList.Add(40)
        _IndexList.Add(55)
        _IndexList.Add(40)
        _IndexList.Add(39)
        _IndexList.Add(56)
        _IndexList.Add(55)
        _IndexList.Add(39)
        _IndexList.Add(56)
        _IndexList.Add(39)
        _IndexList.Add(38)
        _IndexList.Add(57)
        _IndexList.Add(56)
        _IndexList.Add(38)
        _IndexList.Add(57)
        _IndexList.Add(38)
        _IndexList.Add(37)
        _IndexList.Add(58)
        _IndexList.Add(57)
        _IndexList.Add(37)
        _IndexList.Add(58)
        _IndexList.Add(37)
        _IndexList.Add(36)
        _IndexList.Add(59)
        _IndexList.Add(58)
        _IndexList.Add(35)
        _IndexList.Add(58)
        _IndexList.Add(36)
        _IndexList.Add(35)
        _IndexList.Add(60)
        _IndexList.Add(59)
        _IndexList.Add(34)
        _IndexList.Add(59)
        _IndexList.Add(35)
        _IndexList.Add(34)
        _IndexList.Add(61)
        _IndexList.Add(60)
        _IndexList.Add(33)
        _IndexList.Add(60)
        _IndexList.Add(34)
        _IndexList.Add(33)
        _IndexList.Add(62)
        _IndexList.Add(61)
        _IndexList.Add(32)
        _IndexList.Add(61)
        _IndexList.Add(33)
        _IndexList.Add(32)
        _IndexList.Add(63)
        _IndexList.Add(62)
        _IndexList.Add(31)
        _IndexList.Add(62)
        _IndexList.Add(32)
        _IndexList.Add(31)
        _IndexList.Add(64)
        _IndexList.Add(63)
        _IndexList.Add(30)
        _IndexList.Add(63)
        _IndexList.Add(31)
        _IndexList.Add(30)
        _IndexList.Add(65)
        _IndexList.Add(64)
        _IndexList.Add(29)
        _IndexList.Add(64)
        _IndexList.Add(30)
        _IndexList.Add(29)
        _IndexList.Add(66)
        _IndexList.Add(65)
        _IndexList.Add(28)
        _IndexList.Add(65)
        _IndexList.Add(29)
        _IndexList.Add(28)
        _IndexList.Add(67)
        _IndexList.Add(66)
        _IndexList.Add(27)
        _IndexList.Add(66)
        _IndexList.Add(28)
        _IndexList.Add(27)
        _IndexList.Add(68)
        _IndexList.Add(67)
        _IndexList.Add(25)
        _IndexList.Add(67)
        _IndexList.Add(27)
        _IndexList.Add(25)
        _IndexList.Add(25)
        _IndexList.Add(24)
        _IndexList.Add(48)
        _IndexList.Add(25)
        _IndexList.Add(48)
        _IndexList.Add(68)
        ' Z shaft top cap: a fan around hub 69 over ring 47–68, ending with (68,48,69). This is
        ' the last Z triangle, at index position 393, so everything up to here is coloured cvz.
        _IndexList.Add(48)
        _IndexList.Add(47)
        _IndexList.Add(69)
        _IndexList.Add(47)
        _IndexList.Add(49)
        _IndexList.Add(69)
        _IndexList.Add(49)
        _IndexList.Add(50)
        _IndexList.Add(69)
        _IndexList.Add(50)
        _IndexList.Add(51)
        _IndexList.Add(69)
        _IndexList.Add(51)
        _IndexList.Add(52)
        _IndexList.Add(69)
        _IndexList.Add(52)
        _IndexList.Add(53)
        _IndexList.Add(69)
        _IndexList.Add(53)
        _IndexList.Add(54)
        _IndexList.Add(69)
        _IndexList.Add(54)
        _IndexList.Add(55)
        _IndexList.Add(69)
        _IndexList.Add(55)
        _IndexList.Add(56)
        _IndexList.Add(69)
        _IndexList.Add(56)
        _IndexList.Add(57)
        _IndexList.Add(69)
        _IndexList.Add(57)
        _IndexList.Add(58)
        _IndexList.Add(69)
        _IndexList.Add(58)
        _IndexList.Add(59)
        _IndexList.Add(69)
        _IndexList.Add(59)
        _IndexList.Add(60)
        _IndexList.Add(69)
        _IndexList.Add(60)
        _IndexList.Add(61)
        _IndexList.Add(69)
        _IndexList.Add(61)
        _IndexList.Add(62)
        _IndexList.Add(69)
        _IndexList.Add(62)
        _IndexList.Add(63)
        _IndexList.Add(69)
        _IndexList.Add(63)
        _IndexList.Add(64)
        _IndexList.Add(69)
        _IndexList.Add(64)
        _IndexList.Add(65)
        _IndexList.Add(69)
        _IndexList.Add(65)
        _IndexList.Add(66)
        _IndexList.Add(69)
        _IndexList.Add(66)
        _IndexList.Add(67)
        _IndexList.Add(69)
        _IndexList.Add(67)
        _IndexList.Add(68)
        _IndexList.Add(69)
        _IndexList.Add(68)
        _IndexList.Add(48)
        _IndexList.Add(69)
        ' X arrow, index positions 396–791, coloured cvx, with the same five parts as the Z arrow.
        ' The cone base fan puts hub 72 in the middle of each triple; (70,72,71) gives a normal of
        ' (−1,0,0), facing back toward the origin.
        _IndexList.Add(70)
        _IndexList.Add(72)
        _IndexList.Add(71)
        _IndexList.Add(71)
        _IndexList.Add(72)
        _IndexList.Add(73)
        _IndexList.Add(73)
        _IndexList.Add(72)
        _IndexList.Add(74)
        _IndexList.Add(74)
        _IndexList.Add(72)
        _IndexList.Add(75)
        _IndexList.Add(75)
        _IndexList.Add(72)
        _IndexList.Add(76)
        _IndexList.Add(76)
        _IndexList.Add(72)
        _IndexList.Add(77)
        _IndexList.Add(77)
        _IndexList.Add(72)
        _IndexList.Add(78)
        _IndexList.Add(78)
        _IndexList.Add(72)
        _IndexList.Add(79)
        _IndexList.Add(79)
        _IndexList.Add(72)
        _IndexList.Add(80)
        _IndexList.Add(80)
        _IndexList.Add(72)
        _IndexList.Add(81)
        _IndexList.Add(81)
        _IndexList.Add(72)
        _IndexList.Add(82)
        _IndexList.Add(82)
        _IndexList.Add(72)
        _IndexList.Add(83)
        _IndexList.Add(83)
        _IndexList.Add(72)
        _IndexList.Add(84)
        _IndexList.Add(84)
        _IndexList.Add(72)
        _IndexList.Add(85)
        _IndexList.Add(85)
        _IndexList.Add(72)
        _IndexList.Add(86)
        _IndexList.Add(86)
        _IndexList.Add(72)
        _IndexList.Add(87)
        _IndexList.Add(87)
        _IndexList.Add(72)
        _IndexList.Add(88)
        _IndexList.Add(88)
        _IndexList.Add(72)
        _IndexList.Add(89)
        _IndexList.Add(89)
        _IndexList.Add(72)
        _IndexList.Add(90)
        _IndexList.Add(90)
        _IndexList.Add(72)
        _IndexList.Add(91)
        _IndexList.Add(91)
        _IndexList.Add(72)
        _IndexList.Add(92)
        _IndexList.Add(92)
        _IndexList.Add(72)
        _IndexList.Add(70)
        ' X cone sides: 22 triangles joining tip 93 with neighbouring rim points, from (93,92,70)
        ' to (71,93,70).
        _IndexList.Add(93)
        _IndexList.Add(92)
        _IndexList.Add(70)
        _IndexList.Add(93)
        _IndexList.Add(91)
        _IndexList.Add(92)
        _IndexList.Add(93)
        _IndexList.Add(90)
        _IndexList.Add(91)
        _IndexList.Add(93)
        _IndexList.Add(89)
        _IndexList.Add(90)
        _IndexList.Add(93)
        _IndexList.Add(88)
        _IndexList.Add(89)
        _IndexList.Add(93)
        _IndexList.Add(87)
        _IndexList.Add(88)
        _IndexList.Add(93)
        _IndexList.Add(86)
        _IndexList.Add(87)
        _IndexList.Add(93)
        _IndexList.Add(85)
        _IndexList.Add(86)
        _IndexList.Add(93)
        _IndexList.Add(84)
        _IndexList.Add(85)
        _IndexList.Add(93)
        _IndexList.Add(83)
        _IndexList.Add(84)
        _IndexList.Add(93)
        _IndexList.Add(82)
        _IndexList.Add(83)
        _IndexList.Add(93)
        _IndexList.Add(81)
        _IndexList.Add(82)
        _IndexList.Add(93)
        _IndexList.Add(80)
        _IndexList.Add(81)
        _IndexList.Add(93)
        _IndexList.Add(79)
        _IndexList.Add(80)
        _IndexList.Add(93)
        _IndexList.Add(78)
        _IndexList.Add(79)
        _IndexList.Add(93)
        _IndexList.Add(77)
        _IndexList.Add(78)
        _IndexList.Add(93)
        _IndexList.Add(76)
        _IndexList.Add(77)
        _IndexList.Add(93)
        _IndexList.Add(75)
        _IndexList.Add(76)
        _IndexList.Add(93)
        _IndexList.Add(74)
        _IndexList.Add(75)
        _IndexList.Add(93)
        _IndexList.Add(73)
        _IndexList.Add(74)
        _IndexList.Add(93)
        _IndexList.Add(71)
        _IndexList.Add(73)
        _IndexList.Add(71)
        _IndexList.Add(93)
        _IndexList.Add(70)
        ' X shaft bottom cap: a fan around hub 96, from (94,96,95) to (116,96,94).
        _IndexList.Add(94)
        _IndexList.Add(96)
        _IndexList.Add(95)
        _IndexList.Add(95)
        _IndexList.Add(96)
        _IndexList.Add(97)
        _IndexList.Add(97)
        _IndexList.Add(96)
        _IndexList.Add(98)
        _IndexList.Add(98)
        _IndexList.Add(96)
        _IndexList.Add(99)
        _IndexList.Add(99)
        _IndexList.Add(96)
        _IndexList.Add(100)
        _IndexList.Add(100)
        _IndexList.Add(96)
        _IndexList.Add(101)
        _IndexList.Add(101)
        _IndexList.Add(96)
        _IndexList.Add(102)
        _IndexList.Add(102)
        _IndexList.Add(96)
        _IndexList.Add(103)
        _IndexList.Add(103)
        _IndexList.Add(96)
        _IndexList.Add(104)
        _IndexList.Add(104)
        _IndexList.Add(96)
        _IndexList.Add(105)
        _IndexList.Add(105)
        _IndexList.Add(96)
        _IndexList.Add(106)
        _IndexList.Add(106)
        _IndexList.Add(96)
        _IndexList.Add(107)
        _IndexList.Add(107)
        _IndexList.Add(96)
        _IndexList.Add(108)
        _IndexList.Add(108)
        _IndexList.Add(96)
        _IndexList.Add(109)
        _IndexList.Add(109)
        _IndexList.Add(96)
        _IndexList.Add(110)
        _IndexList.Add(110)
        _IndexList.Add(96)
        _IndexList.Add(111)
        _IndexList.Add(111)
        _IndexList.Add(96)
        _IndexList.Add(112)
        _IndexList.Add(112)
        _IndexList.Add(96)
        _IndexList.Add(113)
        _IndexList.Add(113)
        _IndexList.Add(96)
        _IndexList.Add(114)
        _IndexList.Add(114)
        _IndexList.Add(96)
        _IndexList.Add(115)
        _IndexList.Add(115)
        _IndexList.Add(96)
        _IndexList.Add(116)
        _IndexList.Add(116)
        _IndexList.Add(96)
        _IndexList.Add(94)
        ' X shaft wall: 44 triangles between ring 94–116 and ring 117–138, starting with
        ' (117,94,118).
        _IndexList.Add(117)
        _IndexList.Add(94)
        _IndexList.Add(118)
        _IndexList.Add(117)
        _IndexList.Add(116)
        _IndexList.Add(94)
        _IndexList.Add(119)
        _IndexList.Add(116)
        _IndexList.Add(117)
        _IndexList.Add(119)
        _IndexList.Add(115)
        _IndexList.Add(116)
        _IndexList.Add(120)
        _IndexList.Add(115)
        _IndexList.Add(119)
        _IndexList.Add(120)
        _IndexList.Add(114)
        _IndexList.Add(115)
        _IndexList.Add(121)
        _IndexList.Add(114)
        _IndexList.Add(120)
        _IndexList.Add(121)
        _IndexList.Add(113)
        _IndexList.Add(114)
        _IndexList.Add(122)
        _IndexList.Add(113)
        _IndexList.Add(121)
        _IndexList.Add(122)
        _IndexList.Add(112)
        _IndexList.Add(113)
        _IndexList.Add(123)
        _IndexList.Add(112)
        _IndexList.Add(122)
        _IndexList.Add(123)
        _IndexList.Add(111)
        _IndexList.Add(112)
        _IndexList.Add(124)
        _IndexList.Add(111)
        _IndexList.Add(123)
        _IndexList.Add(124)
        _IndexList.Add(110)
        _IndexList.Add(111)
        _IndexList.Add(125)
        _IndexList.Add(110)
        _IndexList.Add(124)
        _IndexList.Add(125)
        _IndexList.Add(109)
        _IndexList.Add(110)
        _IndexList.Add(126)
        _IndexList.Add(109)
        _IndexList.Add(125)
        _IndexList.Add(126)
        _IndexList.Add(108)
        _IndexList.Add(109)
        _IndexList.Add(127)
        _IndexList.Add(108)
        _IndexList.Add(126)
        _IndexList.Add(127)
        _IndexList.Add(107)
        _IndexList.Add(108)
        _IndexList.Add(128)
        _IndexList.Add(107)
        _IndexList.Add(127)
        _IndexList.Add(128)
        _IndexList.Add(106)
        _IndexList.Add(107)
        _IndexList.Add(129)
        _IndexList.Add(105)
        _IndexList.Add(128)
        _IndexList.Add(128)
        _IndexList.Add(105)
        _IndexList.Add(106)
        _IndexList.Add(130)
        _IndexList.Add(104)
        _IndexList.Add(129)
        _IndexList.Add(129)
        _IndexList.Add(104)
        _IndexList.Add(105)
        _IndexList.Add(131)
        _IndexList.Add(103)
        _IndexList.Add(130)
        _IndexList.Add(130)
        _IndexList.Add(103)
        _IndexList.Add(104)
        _IndexList.Add(132)
        _IndexList.Add(102)
        _IndexList.Add(131)
        _IndexList.Add(131)
        _IndexList.Add(102)
        _IndexList.Add(103)
        _IndexList.Add(133)
        _IndexList.Add(101)
        _IndexList.Add(132)
        _IndexList.Add(132)
        _IndexList.Add(101)
        _IndexList.Add(102)
        _IndexList.Add(134)
        _IndexList.Add(100)
        _IndexList.Add(133)
        _IndexList.Add(133)
        _IndexList.Add(100)
        _IndexList.Add(101)
        _IndexList.Add(135)
        _IndexList.Add(99)
        _IndexList.Add(134)
        _IndexList.Add(134)
        _IndexList.Add(99)
        _IndexList.Add(100)
        _IndexList.Add(136)
        _IndexList.Add(98)
        _IndexList.Add(135)
        _IndexList.Add(135)
        _IndexList.Add(98)
        _IndexList.Add(99)
        _IndexList.Add(137)
        _IndexList.Add(97)
        _IndexList.Add(136)
        _IndexList.Add(136)
        _IndexList.Add(97)
        _IndexList.Add(98)
        _IndexList.Add(138)
        _IndexList.Add(95)
        _IndexList.Add(137)
        _IndexList.Add(137)
        _IndexList.Add(95)
        _IndexList.Add(97)
        _IndexList.Add(95)
        _IndexList.Add(118)
        _IndexList.Add(94)
        _IndexList.Add(95)
        _IndexList.Add(138)
        _IndexList.Add(118)
        ' X shaft top cap: a fan around hub 139, ending with (138,139,118) at index position 789.
        _IndexList.Add(118)
        _IndexList.Add(139)
        _IndexList.Add(117)
        _IndexList.Add(117)
        _IndexList.Add(139)
        _IndexList.Add(119)
        _IndexList.Add(119)
        _IndexList.Add(139)
        _IndexList.Add(120)
        _IndexList.Add(120)
        _IndexList.Add(139)
        _IndexList.Add(121)
        _IndexList.Add(121)
        _IndexList.Add(139)
        _IndexList.Add(122)
        _IndexList.Add(122)
        _IndexList.Add(139)
        _IndexList.Add(123)
        _IndexList.Add(123)
        _IndexList.Add(139)
        _IndexList.Add(124)
        _IndexList.Add(124)
        _IndexList.Add(139)
        _IndexList.Add(125)
        _IndexList.Add(125)
        _IndexList.Add(139)
        _IndexList.Add(126)
        _IndexList.Add(126)
        _IndexList.Add(139)
        _IndexList.Add(127)
        _IndexList.Add(127)
        _IndexList.Add(139)
        _IndexList.Add(128)
        _IndexList.Add(128)
        _IndexList.Add(139)
        _IndexList.Add(129)
        _IndexList.Add(129)
        _IndexList.Add(139)
        _IndexList.Add(130)
        _IndexList.Add(130)
        _IndexList.Add(139)
        _IndexList.Add(131)
        _IndexList.Add(131)
        _IndexList.Add(139)
        _IndexList.Add(132)
        _IndexList.Add(132)
        _IndexList.Add(139)
        _IndexList.Add(133)
        _IndexList.Add(133)
        _IndexList.Add(139)
        _IndexList.Add(134)
        _IndexList.Add(134)
        _IndexList.Add(139)
        _IndexList.Add(135)
        _IndexList.Add(135)
        _IndexList.Add(139)
        _IndexList.Add(136)
        _IndexList.Add(136)
        _IndexList.Add(139)
        _IndexList.Add(137)
        _IndexList.Add(137)
        _IndexList.Add(139)
        _IndexList.Add(138)
        _IndexList.Add(138)
        _IndexList.Add(139)
        _IndexList.Add(118)
        ' Y arrow, index positions 792–1187, coloured cvy. The cone base fan runs around hub 142;
        ' (140,141,142) gives a normal of (0,−1,0), facing back toward the origin.
        _IndexList.Add(140)
        _IndexList.Add(141)
        _IndexList.Add(142)
        _IndexList.Add(141)
        _IndexList.Add(143)
        _IndexList.Add(142)
        _IndexList.Add(143)
        _IndexList.Add(144)
        _IndexList.Add(142)
        _IndexList.Add(144)
        _IndexList.Add(145)
        _IndexList.Add(142)
        _IndexList.Add(145)
        _IndexList.Add(146)
        _IndexList.Add(142)
        _IndexList.Add(146)
        _IndexList.Add(147)
        _IndexList.Add(142)
        _IndexList.Add(147)
        _IndexList.Add(148)
        _IndexList.Add(142)
        _IndexList.Add(148)
        _IndexList.Add(149)
        _IndexList.Add(142)
        _IndexList.Add(149)
        _IndexList.Add(150)
        _IndexList.Add(142)
        _IndexList.Add(150)
        _IndexList.Add(151)
        _IndexList.Add(142)
        _IndexList.Add(151)
        _IndexList.Add(152)
        _IndexList.Add(142)
        _IndexList.Add(152)
        _IndexList.Add(153)
        _IndexList.Add(142)
        _IndexList.Add(153)
        _IndexList.Add(154)
        _IndexList.Add(142)
        _IndexList.Add(154)
        _IndexList.Add(155)
        _IndexList.Add(142)
        _IndexList.Add(155)
        _IndexList.Add(156)
        _IndexList.Add(142)
        _IndexList.Add(156)
        _IndexList.Add(157)
        _IndexList.Add(142)
        _IndexList.Add(157)
        _IndexList.Add(158)
        _IndexList.Add(142)
        _IndexList.Add(158)
        _IndexList.Add(159)
        _IndexList.Add(142)
        _IndexList.Add(159)
        _IndexList.Add(160)
        _IndexList.Add(142)
        _IndexList.Add(160)
        _IndexList.Add(161)
        _IndexList.Add(142)
        _IndexList.Add(161)
        _IndexList.Add(162)
        _IndexList.Add(142)
        _IndexList.Add(162)
        _IndexList.Add(140)
        _IndexList.Add(142)
        ' Y cone sides: 22 triangles joining tip 163 with neighbouring rim points.
        _IndexList.Add(163)
        _IndexList.Add(140)
        _IndexList.Add(162)
        _IndexList.Add(163)
        _IndexList.Add(162)
        _IndexList.Add(161)
        _IndexList.Add(163)
        _IndexList.Add(161)
        _IndexList.Add(160)
        _IndexList.Add(163)
        _IndexList.Add(160)
        _IndexList.Add(159)
        _IndexList.Add(163)
        _IndexList.Add(159)
        _IndexList.Add(158)
        _IndexList.Add(163)
        _IndexList.Add(158)
        _IndexList.Add(157)
        _IndexList.Add(163)
        _IndexList.Add(157)
        _IndexList.Add(156)
        _IndexList.Add(163)
        _IndexList.Add(156)
        _IndexList.Add(155)
        _IndexList.Add(163)
        _IndexList.Add(155)
        _IndexList.Add(154)
        _IndexList.Add(163)
        _IndexList.Add(154)
        _IndexList.Add(153)
        _IndexList.Add(163)
        _IndexList.Add(153)
        _IndexList.Add(152)
        _IndexList.Add(163)
        _IndexList.Add(152)
        _IndexList.Add(151)
        _IndexList.Add(163)
        _IndexList.Add(151)
        _IndexList.Add(150)
        _IndexList.Add(163)
        _IndexList.Add(150)
        _IndexList.Add(149)
        _IndexList.Add(163)
        _IndexList.Add(149)
        _IndexList.Add(148)
        _IndexList.Add(163)
        _IndexList.Add(148)
        _IndexList.Add(147)
        _IndexList.Add(163)
        _IndexList.Add(147)
        _IndexList.Add(146)
        _IndexList.Add(163)
        _IndexList.Add(146)
        _IndexList.Add(145)
        _IndexList.Add(163)
        _IndexList.Add(145)
        _IndexList.Add(144)
        _IndexList.Add(163)
        _IndexList.Add(144)
        _IndexList.Add(143)
        _IndexList.Add(163)
        _IndexList.Add(143)
        _IndexList.Add(141)
        _IndexList.Add(141)
        _IndexList.Add(140)
        _IndexList.Add(163)
        ' Y shaft bottom cap: a fan around hub 166, from (164,165,166) to (186,164,166).
        _IndexList.Add(164)
        _IndexList.Add(165)
        _IndexList.Add(166)
        _IndexList.Add(165)
        _IndexList.Add(167)
        _IndexList.Add(166)
        _IndexList.Add(167)
        _IndexList.Add(168)
        _IndexList.Add(166)
        _IndexList.Add(168)
        _IndexList.Add(169)
        _IndexList.Add(166)
        _IndexList.Add(169)
        _IndexList.Add(170)
        _IndexList.Add(166)
        _IndexList.Add(170)
        _IndexList.Add(171)
        _IndexList.Add(166)
        _IndexList.Add(171)
        _IndexList.Add(172)
        _IndexList.Add(166)
        _IndexList.Add(172)
        _IndexList.Add(173)
        _IndexList.Add(166)
        _IndexList.Add(173)
        _IndexList.Add(174)
        _IndexList.Add(166)
        _IndexList.Add(174)
        _IndexList.Add(175)
        _IndexList.Add(166)
        _IndexList.Add(175)
        _IndexList.Add(176)
        _IndexList.Add(166)
        _IndexList.Add(176)
        _IndexList.Add(177)
        _IndexList.Add(166)
        _IndexList.Add(177)
        _IndexList.Add(178)
        _IndexList.Add(166)
        _IndexList.Add(178)
        _IndexList.Add(179)
        _IndexList.Add(166)
        _IndexList.Add(179)
        _IndexList.Add(180)
        _IndexList.Add(166)
        _IndexList.Add(180)
        _IndexList.Add(181)
        _IndexList.Add(166)
        _IndexList.Add(181)
        _IndexList.Add(182)
        _IndexList.Add(166)
        _IndexList.Add(182)
        _IndexList.Add(183)
        _IndexList.Add(166)
        _IndexList.Add(183)
        _IndexList.Add(184)
        _IndexList.Add(166)
        _IndexList.Add(184)
        _IndexList.Add(185)
        _IndexList.Add(166)
        _IndexList.Add(185)
        _IndexList.Add(186)
        _IndexList.Add(166)
        _IndexList.Add(186)
        _IndexList.Add(164)
        _IndexList.Add(166)
        ' Y shaft wall: 44 triangles between ring 164–186 and ring 187–208.
        _IndexList.Add(187)
        _IndexList.Add(188)
        _IndexList.Add(164)
        _IndexList.Add(187)
        _IndexList.Add(164)
        _IndexList.Add(186)
        _IndexList.Add(189)
        _IndexList.Add(187)
        _IndexList.Add(186)
        _IndexList.Add(189)
        _IndexList.Add(186)
        _IndexList.Add(185)
        _IndexList.Add(190)
        _IndexList.Add(189)
        _IndexList.Add(185)
        _IndexList.Add(190)
        _IndexList.Add(185)
        _IndexList.Add(184)
        _IndexList.Add(191)
        _IndexList.Add(190)
        _IndexList.Add(184)
        _IndexList.Add(191)
        _IndexList.Add(184)
        _IndexList.Add(183)
        _IndexList.Add(192)
        _IndexList.Add(191)
        _IndexList.Add(183)
        _IndexList.Add(192)
        _IndexList.Add(183)
        _IndexList.Add(182)
        _IndexList.Add(193)
        _IndexList.Add(192)
        _IndexList.Add(182)
        _IndexList.Add(193)
        _IndexList.Add(182)
        _IndexList.Add(181)
        _IndexList.Add(194)
        _IndexList.Add(193)
        _IndexList.Add(181)
        _IndexList.Add(194)
        _IndexList.Add(181)
        _IndexList.Add(180)
        _IndexList.Add(195)
        _IndexList.Add(194)
        _IndexList.Add(180)
        _IndexList.Add(195)
        _IndexList.Add(180)
        _IndexList.Add(179)
        _IndexList.Add(196)
        _IndexList.Add(195)
        _IndexList.Add(179)
        _IndexList.Add(196)
        _IndexList.Add(179)
        _IndexList.Add(178)
        _IndexList.Add(197)
        _IndexList.Add(196)
        _IndexList.Add(178)
        _IndexList.Add(197)
        _IndexList.Add(178)
        _IndexList.Add(177)
        _IndexList.Add(198)
        _IndexList.Add(197)
        _IndexList.Add(177)
        _IndexList.Add(198)
        _IndexList.Add(177)
        _IndexList.Add(176)
        _IndexList.Add(199)
        _IndexList.Add(198)
        _IndexList.Add(175)
        _IndexList.Add(198)
        _IndexList.Add(176)
        _IndexList.Add(175)
        _IndexList.Add(200)
        _IndexList.Add(199)
        _IndexList.Add(174)
        _IndexList.Add(199)
        _IndexList.Add(175)
        _IndexList.Add(174)
        _IndexList.Add(201)
        _IndexList.Add(200)
        _IndexList.Add(173)
        _IndexList.Add(200)
        _IndexList.Add(174)
        _IndexList.Add(173)
        _IndexList.Add(202)
        _IndexList.Add(201)
        _IndexList.Add(172)
        _IndexList.Add(201)
        _IndexList.Add(173)
        _IndexList.Add(172)
        _IndexList.Add(203)
        _IndexList.Add(202)
        _IndexList.Add(171)
        _IndexList.Add(202)
        _IndexList.Add(172)
        _IndexList.Add(171)
        _IndexList.Add(204)
        _IndexList.Add(203)
        _IndexList.Add(170)
        _IndexList.Add(203)
        _IndexList.Add(171)
        _IndexList.Add(170)
        _IndexList.Add(205)
        _IndexList.Add(204)
        _IndexList.Add(169)
        _IndexList.Add(204)
        _IndexList.Add(170)
        _IndexList.Add(169)
        _IndexList.Add(206)
        _IndexList.Add(205)
        _IndexList.Add(168)
        _IndexList.Add(205)
        _IndexList.Add(169)
        _IndexList.Add(168)
        _IndexList.Add(207)
        _IndexList.Add(206)
        _IndexList.Add(167)
        _IndexList.Add(206)
        _IndexList.Add(168)
        _IndexList.Add(167)
        _IndexList.Add(208)
        _IndexList.Add(207)
        _IndexList.Add(165)
        _IndexList.Add(207)
        _IndexList.Add(167)
        _IndexList.Add(165)
        _IndexList.Add(165)
        _IndexList.Add(164)
        _IndexList.Add(188)
        _IndexList.Add(165)
        _IndexList.Add(188)
        _IndexList.Add(208)
        ' Y shaft top cap: a fan around hub 209. The final triple (208,188,209) ends the list at
        ' index position 1187, which matches the last boundary in ColorCount.
        _IndexList.Add(188)
        _IndexList.Add(187)
        _IndexList.Add(209)
        _IndexList.Add(187)
        _IndexList.Add(189)
        _IndexList.Add(209)
        _IndexList.Add(189)
        _IndexList.Add(190)
        _IndexList.Add(209)
        _IndexList.Add(190)
        _IndexList.Add(191)
        _IndexList.Add(209)
        _IndexList.Add(191)
        _IndexList.Add(192)
        _IndexList.Add(209)
        _IndexList.Add(192)
        _IndexList.Add(193)
        _IndexList.Add(209)
        _IndexList.Add(193)
        _IndexList.Add(194)
        _IndexList.Add(209)
        _IndexList.Add(194)
        _IndexList.Add(195)
        _IndexList.Add(209)
        _IndexList.Add(195)
        _IndexList.Add(196)
        _IndexList.Add(209)
        _IndexList.Add(196)
        _IndexList.Add(197)
        _IndexList.Add(209)
        _IndexList.Add(197)
        _IndexList.Add(198)
        _IndexList.Add(209)
        _IndexList.Add(198)
        _IndexList.Add(199)
        _IndexList.Add(209)
        _IndexList.Add(199)
        _IndexList.Add(200)
        _IndexList.Add(209)
        _IndexList.Add(200)
        _IndexList.Add(201)
        _IndexList.Add(209)
        _IndexList.Add(201)
        _IndexList.Add(202)
        _IndexList.Add(209)
        _IndexList.Add(202)
        _IndexList.Add(203)
        _IndexList.Add(209)
        _IndexList.Add(203)
        _IndexList.Add(204)
        _IndexList.Add(209)
        _IndexList.Add(204)
        _IndexList.Add(205)
        _IndexList.Add(209)
        _IndexList.Add(205)
        _IndexList.Add(206)
        _IndexList.Add(209)
        _IndexList.Add(206)
        _IndexList.Add(207)
        _IndexList.Add(209)
        _IndexList.Add(207)
        _IndexList.Add(208)
        _IndexList.Add(209)
        _IndexList.Add(208)
        _IndexList.Add(188)
        _IndexList.Add(209)
    End Sub
    '
    ' Summary:
    ' Dispose of this class' resources.
    '
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposed is inherited from the base class. The guard relies on the base setting it, so a
        ' second call, such as the device's Disposing event after an explicit Dispose, skips
        ' releasing the buffers again.
        If disposed = False Then
            ' The GPU buffers are released only when disposing is True; with False, only the base
            ' class's Dispose runs.
            If disposing Then
                ' Dispose of buffers.
                If _VertexBuffer IsNot Nothing Then
                    ' Either buffer may be Nothing if construction stopped early, hence the
                    ' separate checks.
                    _VertexBuffer.Dispose()
                End If
                If _IndexBuffer IsNot Nothing Then
                    _IndexBuffer.Dispose()
                End If
            End If
        End If
        ' Called on every path so the base class finishes its own cleanup even when this level has
        ' nothing left to release.
        MyBase.Dispose(disposing)
    End Sub
End Class
