Imports System.Runtime.InteropServices
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI
Imports DX11Engine.EngineResultType
Imports DX11Engine.VertexLayoutType

''' <summary>
''' Builds three axis arrows as line-list geometry: 18 vertices and 18 indices, six per axis (one
''' shaft and two head strokes). Failures are recorded in LastError and logged, never thrown.
''' </summary>
Public Class AxisArrows
  Inherits IsDisposable

  Private _D3D11Device As SlimDX.Direct3D11.Device
  Private _D3D11Context As DeviceContext

  Private _LastError As EngineResult
  Private _VertexBuffer As Buffer
  Private _IndexBuffer As Buffer
  Private _IndexLength As Integer
  ''' <summary>
  ''' Set once an Apply failure has been logged, so repeated per-frame calls log it only once. Draw
  ''' skips while it is set, and only Apply(context) with a non-null context clears it.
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
  ''' Creates a new instance of the <see cref="AxisArrows"/> class with default coloring
  ''' (X-axis - red, Y-axis - green, Z-axis - blue).
  ''' </summary>
  ''' <param name="dX11Device">A <see cref="DX11Device"/> object.</param>
  ''' <param name="scale">The scale factor for the axis arrows.</param>
  Public Sub New(dX11Device As DX11Device, scale As Single)
    _LastError = EngineResult.OK

    ' Check for a valid device
    If (dX11Device Is Nothing) Then
      _LastError = EngineResult.InvalidDevice
      Console.WriteLine("AxisArrows.New: Invalid device.")
      ' With no device no buffers exist, so a later Apply reports InvalidVertexOrIndexBuffer.
      Exit Sub
    End If
    _D3D11Device = dX11Device.D3D11Device
    _D3D11Context = _D3D11Device.ImmediateContext

    ' Define arrow colors
    Dim colX As New Vector3(230 / 255, 40 / 255, 40 / 255)
    ' Components are scaled from 0..255 to 0..1, e.g. 230 / 255 gives about 0.902.
    Dim colY As New Vector3(40 / 255, 160 / 255, 40 / 255)
    Dim colZ As New Vector3(90 / 255, 40 / 255, 230 / 255)

    ' Create the vertex buffer
    If Not CreateVertexBuffer(scale, colX, colY, colZ) Then
      ' Returning early skips the Disposing subscription, so an instance that failed to build is
      ' not released along with the device.
      Exit Sub
    End If

    ' Create the index buffer
    If Not CreateIndexBuffer() Then
      Exit Sub
    End If

    ' Subscribe to the disposing event
    AddHandler dX11Device.Disposing, AddressOf Dispose
  End Sub

  ''' <summary>
  ''' Creates a new instance of the <see cref="AxisArrows"/> class.
  ''' </summary>
  ''' <param name="dX11Device">A <see cref="DX11Device"/> object.</param>
  ''' <param name="scale">The scale factor for the arrows.</param>
  ''' <param name="colX">The color for the X-axis arrow.</param>
  ''' <param name="colY">The color for the Y-axis arrow.</param>
  ''' <param name="colZ">The color for the Z-axis arrow.</param>
  Public Sub New(dX11Device As DX11Device, scale As Single, colX As Drawing.Color, colY As Drawing.Color,
                 colZ As Drawing.Color)
    _LastError = EngineResult.OK

    ' Check for a valid device
    If (dX11Device Is Nothing) Then
      _LastError = EngineResult.InvalidDevice
      Console.WriteLine("AxisArrows.New: Invalid device.")
      Exit Sub
    End If
    _D3D11Device = dX11Device.D3D11Device
    _D3D11Context = _D3D11Device.ImmediateContext

    ' Create the vertex buffer
    If Not CreateVertexBuffer(scale, New Vector3(colX.R / 255, colX.G / 255, colX.B / 255),
                              New Vector3(colY.R / 255, colY.G / 255, colY.B / 255),
                              New Vector3(colZ.R / 255, colZ.G / 255, colZ.B / 255)) Then
      Exit Sub
    End If

    ' Create the index buffer
    If Not CreateIndexBuffer() Then
      Exit Sub
    End If

    ' Subscribe to the disposing event
    AddHandler dX11Device.Disposing, AddressOf Dispose
  End Sub

  ''' <summary>
  ''' Applies a new device context to the <see cref="AxisArrows"/> object.
  ''' </summary>
  ''' <param name="context">The <see cref="DeviceContext"/> to apply.</param>
  Public Sub Apply(context As DeviceContext)
    If (context Is Nothing) Then
      ' Invalid context parameter
      _LastError = EngineResult.InvalidContext
      ' Log only the first failure in a row to avoid flooding the console every frame.
      If _ApplyFailed = False Then
        Console.WriteLine("AxisArrows.Apply: Invalid context.")
        _ApplyFailed = True
      End If
      Exit Sub
    End If

    ' Clearing the flag lets Draw run again after a valid context is supplied.
    _LastError = EngineResult.OK
    _ApplyFailed = False

    ' Use the new device context
    _D3D11Context = context

    ' Apply axis arrows
    Apply()
  End Sub

  ''' <summary>
  ''' Applies the <see cref="AxisArrows"/> to the device context.
  ''' </summary>
  Public Sub Apply()
    ' Check for a valid vertex and index buffer
    If (_VertexBuffer Is Nothing) Or (_IndexBuffer Is Nothing) Then
      ' Invalid vertex buffer
      _LastError = EngineResult.InvalidVertexOrIndexBuffer
      If _ApplyFailed = False Then
        Console.WriteLine("AxisArrows.Apply: Invalid vertex or index buffer.")
        _ApplyFailed = True
      End If
      Exit Sub
    End If

    ' Draw uses whatever topology and buffers the context currently holds, so this binding must
    ' run again whenever another object has rebound the input assembler. Apply() alone does not
    ' clear an earlier failure flag.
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
  ''' Renders the <see cref="AxisArrows"/> using an indexed draw call.
  ''' </summary>
  Public Sub Draw()
    ' Check for a pre-failed state
    If _ApplyFailed Then
      ' Draw does not check the buffers itself; it relies on Apply having set this flag.
      Exit Sub
    End If

    ' Begin drawing
    _D3D11Context.DrawIndexed(_IndexLength, 0, 0)
  End Sub

  Private Function CreateVertexBuffer(scale As Single, cvx As Vector3, cvy As Vector3, cvz As Vector3) As Boolean
    Dim bytes As Long
    Dim bufferDesc As BufferDescription
    Dim stream As DataStream = Nothing

    ' Create the vertex buffer
    With bufferDesc
      ' 18 = 3 axes x 3 lines x 2 vertices. The size must equal the number of writes below.
      bytes = 18 * Marshal.SizeOf(GetType(CustomVertex.PositionColored))
      .SizeInBytes = bytes
      .Usage = ResourceUsage.Default
      .BindFlags = BindFlags.VertexBuffer
      ' Default usage with no CPU access means the buffer cannot be mapped, so scale and colors
      ' are fixed at construction.
      .CpuAccessFlags = 0
      .OptionFlags = ResourceOptionFlags.None
    End With

    Try
      stream = New DataStream(bytes, True, True)
      stream.Position = 0

      Dim sample As New CustomVertex.PositionColored
      With sample
        .Color = cvx
        ' The shaft runs from -scale to +scale. With scale 2 it spans -2..2 and the head strokes
        ' run from (1.8, -0.1) and (1.8, 0.1) to the tip at (2, 0).
        .Position = New Vector3(-1 * scale, 0, 0)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        .Position = New Vector3(1 * scale, 0, 0)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        .Position = New Vector3(0.9F * scale, -0.05F * scale, 0)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        ' The tip is written twice because LineList pairs vertices: (tail, tip), (head1, tip),
        ' (tip, head2).
        .Position = New Vector3(1 * scale, 0, 0)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        .Position = New Vector3(0.9F * scale, 0.05F * scale, 0)
        stream.Write(Of CustomVertex.PositionColored)(sample)

        .Color = cvy
        .Position = New Vector3(0, -1 * scale, 0)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        .Position = New Vector3(0, 1 * scale, 0)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        .Position = New Vector3(-0.05F * scale, 0.9F * scale, 0)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        .Position = New Vector3(0, 1 * scale, 0)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        .Position = New Vector3(0.05F * scale, 0.9F * scale, 0)
        stream.Write(Of CustomVertex.PositionColored)(sample)

        ' The Z arrowhead is offset along Y, so it lies in the YZ plane.
        .Color = cvz
        .Position = New Vector3(0, 0, -1 * scale)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        .Position = New Vector3(0, 0, 1 * scale)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        .Position = New Vector3(0, -0.05F * scale, 0.9F * scale)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        .Position = New Vector3(0, 0, 1 * scale)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        stream.Write(Of CustomVertex.PositionColored)(sample)
        .Position = New Vector3(0, 0.05F * scale, 0.9F * scale)
        stream.Write(Of CustomVertex.PositionColored)(sample)
      End With

      ' Rewind so the buffer takes its initial data from the first vertex, not from the end of the
      ' writes.
      stream.Position = 0
      _VertexBuffer = New Buffer(_D3D11Device, stream, bufferDesc)
      stream.Close()
    Catch ex As Exception
      _LastError = EngineResult.VertexBufferCreationFailed
      Console.WriteLine("AxisArrows.CreateVertexBuffer: Error: " & ex.ToString)
      Return False
    Finally
      ' Runs on both the success and the failure path.
      If (stream IsNot Nothing) Then
        stream.Dispose()
      End If
    End Try

    Return True
  End Function

  Private Function CreateIndexBuffer() As Boolean
    Dim bytes As Long
    Dim bufferDesc As BufferDescription
    Dim stream As DataStream = Nothing

    ' Create the index buffer
    _IndexLength = 18
    With bufferDesc
      ' 16-bit indices: 18 x 2 = 36 bytes, matching the R16_UInt format bound in Apply.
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

      ' Indices are simply 0..17 in order; LineList turns them into 9 separate lines.
      For i As Integer = 0 To _IndexLength - 1
        stream.Write(Of UInt16)(CUShort(i))
      Next

      stream.Position = 0
      _IndexBuffer = New Buffer(_D3D11Device, stream, bufferDesc)
      stream.Close()
    Catch ex As Exception
      _LastError = EngineResult.IndexBufferCreationFailed
      Console.WriteLine("AxisArrows.CreateIndexBuffer: Error: " & ex.ToString)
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
