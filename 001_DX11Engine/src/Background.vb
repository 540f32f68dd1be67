Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI
Imports DX11Engine.EngineResultType
Imports DX11Engine.VertexLayoutType

''' <summary>
''' A gradient quad of four vertices drawn as a triangle strip without an index buffer. It does not
''' subscribe to the device's Disposing event, so its owner must dispose it.
''' </summary>
Public Class Background
  Inherits IsDisposable

  Private _D3D11Device As SlimDX.Direct3D11.Device
  Private _D3D11Context As DeviceContext
  Private _VertexBuffer As Buffer
  Private _LastError As EngineResult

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

  Sub New(dX11Device As DX11Device, topColor As Drawing.Color, bottomColor As Drawing.Color)
    _LastError = EngineResult.OK

    ' Check for a valid device
    If (dX11Device Is Nothing) Then
      _LastError = EngineResult.InvalidDevice
      Console.WriteLine("Backdrop.New: Invalid device.")
      Exit Sub
    End If
    _D3D11Device = dX11Device.D3D11Device
    _D3D11Context = _D3D11Device.ImmediateContext

    ' Create the vertex buffer
    If Not CreateVertexBuffer(topColor, bottomColor) Then
      Exit Sub
    End If
  End Sub

  ''' <summary>
  ''' Applies a new device context to the <see cref="Background"/> object.
  ''' </summary>
  ''' <param name="context">The <see cref="DeviceContext"/> to apply.</param>
  Public Sub Apply(context As DeviceContext)
    If (context Is Nothing) Then
      ' Invalid context parameter
      _LastError = EngineResult.InvalidContext
      Console.WriteLine("Backdrop.Apply: Invalid context.")
      Exit Sub
    End If

    ' Use the new device context
    _D3D11Context = context

    ' Apply the backdrop
    Apply()
  End Sub

  Public Sub Apply()
    ' Check for a valid vertex buffer
    If (_VertexBuffer Is Nothing) Then
      ' Invalid vertex buffer
      _LastError = EngineResult.InvalidVertexBuffer
      ' Unlike the axis classes there is no once-only flag, so this logs on every call while the
      ' buffer is missing.
      Console.WriteLine("Backdrop.Apply: Invalid vertex buffer.")
      Exit Sub
    End If

    ' Draw(4, 0) relies on this strip topology and binding being current on the context.
    With _D3D11Context
      ' Tell the input-assembler stage which primitive topology to use
      .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleStrip

      ' Bind the vertex buffer to the input-assembler stage
      .InputAssembler.SetVertexBuffers(0, _
          New VertexBufferBinding(_VertexBuffer, CustomVertex.StrideSize(VertexLayout.PositionColored), 0))
    End With
  End Sub

  ''' <summary>
  ''' Renders the backdrop quad using a non-indexed draw call.
  ''' </summary>
  Public Sub Draw()
    ' Check for a valid state
    If (_VertexBuffer Is Nothing) Then
      ' Invalid vertex buffer
      _LastError = EngineResult.InvalidVertexOrIndexBuffer
      Console.WriteLine("Backdrop.Draw: Invalid vertex buffer.")
      Exit Sub
    End If

    ' Begin drawing
    _D3D11Context.Draw(4, 0)
  End Sub

  Private Function CreateVertexBuffer(topColor As Drawing.Color, bottomColor As Drawing.Color) As Boolean
    Dim bytes As Long
    Dim bufferDesc As BufferDescription
    Dim stream As DataStream = Nothing

    ' Prepare a buffer description
    With bufferDesc
      ' 4 x stride, the same stride used in the vertex binding. The size must match the four
      ' writes below.
      bytes = 4 * CustomVertex.StrideSize(VertexLayout.PositionColored)
      .SizeInBytes = bytes
      .Usage = ResourceUsage.Default
      .BindFlags = BindFlags.VertexBuffer
      .CpuAccessFlags = 0
      .OptionFlags = ResourceOptionFlags.None
    End With

    Try
      Dim sample As New CustomVertex.PositionColored
      stream = New DataStream(bytes, True, True)
      stream.Position = 0

      ' Write the quad's vertices to the buffer
      sample.Color = CType(New Color4(topColor), Vector3)
      ' Strip order top-left, top-right, bottom-left, bottom-right forms two triangles covering x
      ' and y from -1 to 1 at z = 1.0. The cast to Vector3 drops the alpha of the color.
      sample.Position = New Vector3(-1.0F, 1.0F, 1.0F)
      stream.Write(Of CustomVertex.PositionColored)(sample)
      sample.Position = New Vector3(1.0F, 1.0F, 1.0F)
      stream.Write(Of CustomVertex.PositionColored)(sample)
      ' The top pair takes topColor and the bottom pair takes bottomColor, so the color blends
      ' vertically across the quad.
      sample.Color = CType(New Color4(bottomColor), Vector3)
      sample.Position = New Vector3(-1.0F, -1.0F, 1.0F)
      stream.Write(Of CustomVertex.PositionColored)(sample)
      sample.Position = New Vector3(1.0F, -1.0F, 1.0F)
      stream.Write(Of CustomVertex.PositionColored)(sample)

      ' Rewind so the buffer takes its initial data from the first vertex.
      stream.Position = 0
      ' Create a vertex buffer
      _VertexBuffer = New Buffer(_D3D11Device, stream, bufferDesc)
      stream.Close()
    Catch ex As Exception
      _LastError = EngineResult.VertexBufferCreationFailed
      Console.WriteLine("Backdrop.CreateVertexBuffer: Error: " & ex.ToString)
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
      ' The buffer is released only when disposing is true, and the disposed guard prevents a
      ' second release.
      If (disposing) Then
        ' Dispose managed objects
        If (_VertexBuffer IsNot Nothing) Then
          _VertexBuffer.Dispose()
        End If
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

#End Region

End Class
