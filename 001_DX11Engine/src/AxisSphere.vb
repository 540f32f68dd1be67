Imports System.Runtime.InteropServices
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI
Imports DX11Engine.EngineResultType
Imports DX11Engine.VertexLayoutType

''' <summary>
''' Draws three circles of the given radius around the origin as a line list: X in the YZ plane, Y
''' in the XZ plane, Z in the XY plane. Each circle holds 2 x (segments + 1) vertices.
''' </summary>
Public Class AxisSphere
  Inherits IsDisposable

  Private _D3D11Device As SlimDX.Direct3D11.Device
  Private _D3D11Context As DeviceContext

  Private _LastError As EngineResult
  Private _VertexBuffer As Buffer
  Private _IndexBuffer As Buffer
  Private _IndexLength As Integer
  ''' <summary>
  ''' Set once an Apply failure has been logged, so per-frame calls log it only once. Draw skips
  ''' while it is set, and only Apply(context) with a non-null context clears it.
  ''' </summary>
  Private _ApplyFailed As Boolean = False

  Public ReadOnly Property Layout As VertexLayout
    Get
      Return VertexLayout.PositionColored
    End Get
  End Property

  Public ReadOnly Property LastError As EngineResult
    Get
      Return _LastError
    End Get
  End Property

  ''' <summary>
  ''' Creates a new instance of the <see cref="AxisSphere"/> class with default coloring
  ''' (X-axis - red, Y-axis - green, Z-axis - blue).
  ''' </summary>
  ''' <param name="dX11Device">A <see cref="DX11Device"/> object.</param>
  ''' <param name="radius">The radius of the sphere.</param>
  ''' <param name="segments">The number of segments that make up each circle of the sphere.</param>
  Public Sub New(dX11Device As DX11Device, radius As Single, segments As Integer)
    _LastError = EngineResult.OK

    ' Check for a valid Direct3D-11 device
    If (dX11Device Is Nothing) Then
      _LastError = EngineResult.InvalidDevice
      Console.WriteLine("AxisSphere.New: Invalid device.")
      Exit Sub
    End If
    _D3D11Device = dX11Device.D3D11Device
    _D3D11Context = _D3D11Device.ImmediateContext

    ' Define the colors for the X-, Y-, and Z-arrows
    Dim colX As New Vector3(230 / 255, 40 / 255, 40 / 255)
    ' The colors match the AxisArrows defaults, e.g. 230 / 255 gives about 0.902.
    Dim colY As New Vector3(40 / 255, 160 / 255, 40 / 255)
    Dim colZ As New Vector3(90 / 255, 40 / 255, 230 / 255)

    ' Create the vertex buffer
    If Not CreateVertexBuffer(radius, segments, colX, colY, colZ) Then
      ' Returning early skips the Disposing subscription, so an instance that failed to build is
      ' not released along with the device.
      Exit Sub
    End If

    ' Create the index buffer
    If Not CreateIndexBuffer(segments) Then
      Exit Sub
    End If

    ' Subscribe to the disposing event
    AddHandler dX11Device.Disposing, AddressOf Dispose
  End Sub

  ''' <summary>
  ''' Creates a new instance of the <see cref="AxisSphere"/> class.
  ''' </summary>
  ''' <param name="dX11Device">A <see cref="DX11Device"/> object.</param>
  ''' <param name="radius">The radius of the sphere.</param>
  ''' <param name="segments">The number of segments that make up each circle of the sphere.</param>
  ''' <param name="colX">The color for the X-axis arrow.</param>
  ''' <param name="colY">The color for the Y-axis arrow.</param>
  ''' <param name="colZ">The color for the Z-axis arrow.</param>
  Public Sub New(dX11Device As DX11Device, radius As Single, segments As Integer, colX As Drawing.Color,
                 colY As Drawing.Color,
                 colZ As Drawing.Color)
    _LastError = EngineResult.OK

    ' Check for a valid device
    If (dX11Device Is Nothing) Then
      _LastError = EngineResult.InvalidDevice
      Console.WriteLine("AxisSphere.New: Invalid device.")
      Exit Sub
    End If
    _D3D11Device = dX11Device.D3D11Device
    _D3D11Context = _D3D11Device.ImmediateContext

    ' Create the vertex buffer
    If Not CreateVertexBuffer(radius, segments, New Vector3(colX.R / 255, colX.G / 255, colX.B / 255),
                              New Vector3(colY.R / 255, colY.G / 255, colY.B / 255),
                              New Vector3(colZ.R / 255, colZ.G / 255, colZ.B / 255)) Then
      Exit Sub
    End If

    ' Create the index buffer
    If Not CreateIndexBuffer(segments) Then
      Exit Sub
    End If

    ' Subscribe to the disposing event
    AddHandler dX11Device.Disposing, AddressOf Dispose
  End Sub

  ''' <summary>
  ''' Applies a new device context to the <see cref="AxisSphere"/>.
  ''' </summary>
  ''' <param name="context">The <see cref="DeviceContext"/> to apply.</param>
  Public Sub Apply(context As DeviceContext)
    If (context Is Nothing) Then
      ' Invalid context parameter
      _LastError = EngineResult.InvalidContext
      ' Log only the first failure in a row to avoid flooding the console every frame.
      If _ApplyFailed = False Then
        Console.WriteLine("AxisSphere.Apply: Invalid context.")
        _ApplyFailed = True
      End If
      Exit Sub
    End If

    ' Clearing the flag lets Draw run again after a valid context is supplied.
    _LastError = EngineResult.OK
    _ApplyFailed = False

    ' Use the new device context
    _D3D11Context = context

    ' Apply the axis sphere
    Apply()
  End Sub

  ''' <summary>
  ''' Applies the <see cref="AxisSphere"/> to the device context.
  ''' </summary>
  Public Sub Apply()
    ' Check for a valid vertex and index buffer
    If (_VertexBuffer Is Nothing) Or (_IndexBuffer Is Nothing) Then
      ' Invalid vertex buffer
      _LastError = EngineResult.InvalidVertexOrIndexBuffer
      If _ApplyFailed = False Then
        Console.WriteLine("AxisSphere.Apply: Invalid vertex or index buffer.")
        _ApplyFailed = True
      End If
      Exit Sub
    End If

    ' Draw uses whatever topology and buffers the context holds, so this must run again after any
    ' other object rebinds the input assembler.
    With _D3D11Context
      ' Tell the input-assembler stage which primitive topology to use
      .InputAssembler.PrimitiveTopology = PrimitiveTopology.LineList

      ' Bind the vertex buffer to the input-assembler stage
      .InputAssembler.SetVertexBuffers(0, _
          New VertexBufferBinding(_VertexBuffer, CustomVertex.StrideSize(VertexLayout.PositionColored), 0))

      ' Bind the index buffer to the input-assembler stage
      .InputAssembler.SetIndexBuffer(_IndexBuffer, Format.R16_UInt, 0)
    End With
  End Sub

  ''' <summary>
  ''' Renders the <see cref="AxisSphere"/> using an indexed draw call.
  ''' </summary>
  Public Sub Draw()
    ' Check for a pre-failed state
    If _ApplyFailed Then
      Exit Sub
    End If

    ' Begin drawing
    _D3D11Context.DrawIndexed(_IndexLength, 0, 0)
  End Sub

  Private Function CreateVertexBuffer(radius As Single, segments As Integer, cvx As Vector3, cvy As Vector3,
                                      cvz As Vector3) As Boolean
    Dim bytes As Long
    Dim bufferDesc As BufferDescription
    Dim stream As DataStream = Nothing

    ' Create the vertex buffer
    With bufferDesc
      ' Three circles x (1 start + 2 x segments + 1 closing) vertices. For segments = 32 that
      ' gives 198 vertices, and the size must match the writes below.
      bytes = ((segments + 1) * 6) * Marshal.SizeOf(GetType(CustomVertex.PositionColored))
      .SizeInBytes = bytes
      .Usage = ResourceUsage.Default
      .BindFlags = BindFlags.VertexBuffer
      .CpuAccessFlags = 0
      .OptionFlags = ResourceOptionFlags.None
    End With

    Try
      stream = New DataStream(bytes, True, True)
      stream.Position = 0

      ' Division here is floating point. With segments = 0 the loops never run and each circle
      ' collapses to one zero-length line, which still matches the 6-vertex size.
      Dim delta As Single = CType((2 * Math.PI) / segments, Single)
      Dim angle As Single = 0
      Dim sample As New CustomVertex.PositionColored
      sample.Color = cvx
      sample.Position.X = 0
      ' At angle 0 the first X-circle vertex is (0, radius, 0).
      sample.Position.Y = radius * CType(Math.Cos(CType(angle, Double)), Single)
      sample.Position.Z = radius * CType(Math.Sin(CType(angle, Double)), Single)
      stream.Write(Of CustomVertex.PositionColored)(sample)
      ' Each point is written twice because it ends one line and starts the next. The sequence p0,
      ' p1, p1, p2, p2, ... pairs into consecutive chords.
      For i As Integer = 0 To segments - 1
        angle += delta
        sample.Position.Y = radius * CType(Math.Cos(CType(angle, Double)), Single)
        sample.Position.Z = radius * CType(Math.Sin(CType(angle, Double)), Single)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        stream.Write(Of CustomVertex.PositionColored)(sample)
      Next
      ' The accumulated angle only approximates 2 x pi after repeated additions, so the closing
      ' vertex is taken at exactly 0. This adds the (segments + 1)th line.
      angle = 0
      sample.Position.Y = radius * CType(Math.Cos(CType(angle, Double)), Single)
      sample.Position.Z = radius * CType(Math.Sin(CType(angle, Double)), Single)
      stream.Write(Of CustomVertex.PositionColored)(sample)

      ' The same sample is reused, so each circle zeroes its own axis component first. The X
      ' circle relies on X = 0 set above.
      sample.Color = cvy
      sample.Position.Y = 0
      ' The angle is still 0, so the Y circle starts at (radius, 0, 0).
      sample.Position.X = radius * CType(Math.Cos(CType(angle, Double)), Single)
      sample.Position.Z = radius * CType(Math.Sin(CType(angle, Double)), Single)
      stream.Write(Of CustomVertex.PositionColored)(sample)
      For i As Integer = 0 To segments - 1
        angle += delta
        sample.Position.X = radius * CType(Math.Cos(CType(angle, Double)), Single)
        sample.Position.Z = radius * CType(Math.Sin(CType(angle, Double)), Single)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        stream.Write(Of CustomVertex.PositionColored)(sample)
      Next
      angle = 0
      sample.Position.X = radius * CType(Math.Cos(CType(angle, Double)), Single)
      sample.Position.Z = radius * CType(Math.Sin(CType(angle, Double)), Single)
      stream.Write(Of CustomVertex.PositionColored)(sample)

      ' The Z circle also starts at (radius, 0, 0) because the angle was reset.
      sample.Color = cvz
      sample.Position.Z = 0
      sample.Position.X = radius * CType(Math.Cos(CType(angle, Double)), Single)
      sample.Position.Y = radius * CType(Math.Sin(CType(angle, Double)), Single)
      stream.Write(Of CustomVertex.PositionColored)(sample)

      For i As Integer = 0 To segments - 1
        angle += delta
        sample.Position.X = radius * CType(Math.Cos(CType(angle, Double)), Single)
        sample.Position.Y = radius * CType(Math.Sin(CType(angle, Double)), Single)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        stream.Write(Of CustomVertex.PositionColored)(sample)
      Next
      angle = 0
      sample.Position.X = radius * CType(Math.Cos(CType(angle, Double)), Single)
      sample.Position.Y = radius * CType(Math.Sin(CType(angle, Double)), Single)
      stream.Write(Of CustomVertex.PositionColored)(sample)

      stream.Position = 0
      _VertexBuffer = New Buffer(_D3D11Device, stream, bufferDesc)
      stream.Close()
    Catch ex As Exception
      _LastError = EngineResult.VertexBufferCreationFailed
      Console.WriteLine("AxisSphere.CreateVertexBuffer: Error: " & ex.ToString)
      Return False
    Finally
      If (stream IsNot Nothing) Then
        stream.Dispose()
      End If
    End Try

    Return True
  End Function

  Private Function CreateIndexBuffer(segments As Integer) As Boolean
    Dim bytes As Long
    Dim bufferDesc As BufferDescription
    Dim stream As DataStream = Nothing

    ' Create the index buffer
    With bufferDesc
      ' The index count equals the vertex count. The indices are 16-bit, so the largest index
      ' (count - 1) must stay at or below 65535, which limits segments to 10921.
      _IndexLength = (segments + 1) * 6
      bytes = _IndexLength * Marshal.SizeOf(GetType(UInt16))
      .SizeInBytes = bytes
      .Usage = ResourceUsage.Default
      .BindFlags = BindFlags.IndexBuffer
      .CpuAccessFlags = 0
      .OptionFlags = ResourceOptionFlags.None
    End With

    Try
      stream = New DataStream(bytes, True, True)
      stream.Position = 0

      ' Sequential indices; LineList pairs them into the same chords as the vertex order.
      For i As Integer = 0 To _IndexLength - 1
        stream.Write(Of UInt16)(CUShort(i))
      Next

      ' Rewind so the buffer takes its initial data from the first index.
      stream.Position = 0
      _IndexBuffer = New Buffer(_D3D11Device, stream, bufferDesc)
      stream.Close()
    Catch ex As Exception
      _LastError = EngineResult.IndexBufferCreationFailed
      Console.WriteLine("AxisSphere.CreateIndexBuffer: Error: " & ex.ToString)
      Return False
    Finally
      If (stream IsNot Nothing) Then
        stream.Dispose()
      End If
    End Try

    Return True
  End Function

#Region "IDisposable Members"
  Protected Overrides Sub Dispose(disposing As Boolean)
    If Not (Me.disposed) Then
      ' The buffers are released only when disposing is true, and the disposed guard prevents a
      ' second release.
      If (disposing) Then
        ' Dispose managed objects
        If (_VertexBuffer IsNot Nothing) Then
          _VertexBuffer.Dispose()
        End If
        If (_IndexBuffer IsNot Nothing) Then
          _IndexBuffer.Dispose()
        End If

      End If
    End If
    MyBase.Dispose(disposing)
  End Sub
#End Region

End Class
