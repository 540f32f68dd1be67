' Owns a Direct3D 11 vertex buffer and an optional index buffer built from raw byte arrays, and
' binds and draws them as a triangle list. CreateVertexBuffer and CreateIndexBuffer upload the
' data and record stride, counts and format. Apply binds them to the input assembler, and Draw
' then issues an indexed or plain draw depending on what was created. A failed Apply sets a flag
' that makes Draw do nothing and limits console output to one message per failure streak. The
' buffers are released on Dispose, which is also wired to the owning device's Disposing event.
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI

Public Class GeometryBuffer
	Inherits IsDisposable

	Private _D3D11Device As Direct3D11.Device
	Private _D3D11Context As Direct3D11.DeviceContext
	Private _LastError As EngineResult = EngineResult.OK

	' VertexBuffer
	Private _VertexBuffer As Direct3D11.Buffer
	''' <summary>
	''' Byte size of one vertex for _Layout, taken from CustomVertex.StrideSize; used both to count
	''' vertices and as the binding stride.
	''' </summary>
	Private _VertexStrideSize As Integer
	Private _VertexCount As Integer
	Private _Layout As VertexLayout
	Public ReadOnly Property Layout As VertexLayout
		Get
			Return _Layout
		End Get
	End Property

	' IndexBuffer
	Private _IndexBuffer As Direct3D11.Buffer
	Private _IndexFormat As DXGI.Format
	Private _IndexLength As Integer
	''' <summary>
	''' True after CreateIndexBuffer receives a non-null array, even if that call then fails; Apply
	''' and Draw use it to choose between indexed and plain drawing.
	''' </summary>
	Private _UseIndexBuffer As Boolean = False

	Public ReadOnly Property LastError As EngineResult
		Get
			Return _LastError
		End Get
	End Property

	''' <summary>
	''' Set by the first Apply failure and cleared only by Apply(context) after its null check;
	''' while it is set, Draw returns at once and repeated failures print no further messages.
	''' </summary>
	Private _ApplyFailed As Boolean = False

	Public Sub New(dX11Device As DX11Device)
		If dX11Device Is Nothing Then
			_LastError = EngineResult.InvalidDevice
			Console.WriteLine("GeometryBuffer.New: Invalid device.")
			Return
		End If

		_D3D11Device = dX11Device.D3D11Device
		_D3D11Context = _D3D11Device.ImmediateContext
		' Ties the buffers' lifetime to the device: when the device raises Disposing, this
		' object's Dispose runs and frees both buffers.
		AddHandler dX11Device.Disposing, AddressOf Dispose
	End Sub

	''' <summary>
	''' [Applies the vertex and indexbuffer to the context and sets the PrimitiveTopology to TriangleList]
	''' </summary>
	''' <param name="context"></param>
	Public Sub Apply(context As Direct3D11.DeviceContext)
		If context Is Nothing Then
			_LastError = EngineResult.InvalidContext
			If Not _ApplyFailed Then
				Console.WriteLine("GeometryBuffer.Apply: Invalid context.")
				_ApplyFailed = True
			End If
			Return
		End If
		_LastError = EngineResult.OK
		' Clearing the flag before the parameterless Apply lets a failure from an earlier frame be
		' retried and reported again.
		_ApplyFailed = False

		_D3D11Context = context
		Apply()
	End Sub
	''' <summary>
	''' [Applies the vertex and indexbuffer to the context and sets the PrimitiveTopology to TriangleList]
	''' </summary>
	Public Sub Apply()
		If _VertexBuffer Is Nothing Then
			_LastError = EngineResult.InvalidVertexBuffer
			If Not _ApplyFailed Then
				Console.WriteLine("GeometryBuffer.Apply: Invalid vertex buffer.")
				_ApplyFailed = True
			End If
			Return
		End If
		' Every supported layout binds the same way, to slot 0 at offset 0 with the stored stride.
		' The Select only rejects layouts outside the five listed, and that rejection leaves Draw
		' disabled.
		Select Case _Layout
			Case VertexLayout.PositionOnly
				With _D3D11Context
					.InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
					.InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, _VertexStrideSize, 0))
				End With
			Case VertexLayout.PositionNormal
				With _D3D11Context
					.InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
					.InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, _VertexStrideSize, 0))
				End With
			Case VertexLayout.PositionNormalColored
				With _D3D11Context
					.InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
					.InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, _VertexStrideSize, 0))
				End With
			Case VertexLayout.PositionNormalTextured
				With _D3D11Context
					.InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
					.InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, _VertexStrideSize, 0))
				End With
			Case VertexLayout.PositionNormalColoredTextured
				With _D3D11Context
					.InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
					.InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, _VertexStrideSize, 0))
				End With
			Case Else
				_LastError = EngineResult.UnsupportedLayout
				If Not _ApplyFailed Then
					Console.WriteLine("GeometryBuffer.Apply: Unsupported layout.")
					_ApplyFailed = True
				End If
				Return
		End Select

		' When indexing is requested but no buffer exists, the index slot is cleared and the
		' failure flag is set, so Draw will not issue DrawIndexed against it.
		If _UseIndexBuffer Then
			If _IndexBuffer Is Nothing Then
				_D3D11Context.InputAssembler.SetIndexBuffer(Nothing, DXGI.Format.Unknown, 0)
				_LastError = EngineResult.InvalidIndexBuffer
				If Not _ApplyFailed Then
					Console.WriteLine("GeometryBuffer.Apply: Invalid index buffer.")
					_ApplyFailed = True
				End If
			Else
				_D3D11Context.InputAssembler.SetIndexBuffer(_IndexBuffer, _IndexFormat, 0)
			End If
		Else
			' Clearing the slot stops an index buffer left by an earlier object from staying bound
			' during this non-indexed draw.
			_D3D11Context.InputAssembler.SetIndexBuffer(Nothing, DXGI.Format.Unknown, 0)
		End If
	End Sub
	''' <summary>
	''' Draws _IndexLength indices or _VertexCount vertices from the start of the bound buffers; it
	''' relies on Apply having bound this object's buffers and on the caller having set the shaders.
	''' </summary>
	Public Sub Draw()
		If _ApplyFailed Then Return
		If _UseIndexBuffer Then
			_D3D11Context.DrawIndexed(_IndexLength, 0, 0)
		Else
			_D3D11Context.Draw(_VertexCount, 0)
		End If
	End Sub

	''' <summary>
	''' Draws a sub-range of the index buffer; for example, count 6 and start 12 draw indices 12 to
	''' 17, the fifth and sixth triangles. Unlike Draw, it does not check _ApplyFailed.
	''' </summary>
	Public Sub DrawIndexed(count As Integer, start As Integer)
		If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
			_LastError = EngineResult.InvalidVertexOrIndexBuffer
			Console.WriteLine("GeometryBuffer.Draw: Invalid vertex or index buffer.")
		Else
			_D3D11Context.DrawIndexed(count, start, 0)
		End If
	End Sub

	Public Sub CreateVertexBuffer(vertexArray As Byte(), layout As VertexLayout)
		_LastError = EngineResult.OK
		If vertexArray Is Nothing Then
			_LastError = EngineResult.VertexBufferCreationFailed
			Console.WriteLine("GeometryBuffer.CreateVertexBuffer: Invalid array.")
			Return
		End If
		' Recreating replaces the old buffer, which is disposed first so its GPU memory is not
		' held alongside the new one.
		If _VertexBuffer IsNot Nothing Then _VertexBuffer.Dispose() : _VertexBuffer = Nothing
		_Layout = layout
		_VertexStrideSize = CustomVertex.StrideSize(layout)
		' The vertex count is the byte length over the stride, e.g. 96 bytes at a 24-byte stride
		' gives 4; CInt rounds a non-whole result to the nearest integer.
		_VertexCount = CInt(vertexArray.Length / _VertexStrideSize)

		' Default usage with no CPU access: the contents are fixed at creation, so changing the
		' geometry means calling this method again.
		Dim vertexDesc As New BufferDescription() With {
			.SizeInBytes = vertexArray.Length,
			.Usage = ResourceUsage.Default,
			.BindFlags = BindFlags.VertexBuffer,
			.CpuAccessFlags = CpuAccessFlags.None,
			.OptionFlags = ResourceOptionFlags.None
		}

		Dim s As DataStream = Nothing
		Try
			' The stream wraps the caller's array, and the buffer is filled from it starting at
			' position 0.
			s = New DataStream(vertexArray, True, True)
			s.Position = 0
			_VertexBuffer = New Direct3D11.Buffer(_D3D11Device, s, vertexDesc)
			s.Close()
		Catch ex As Exception
			_LastError = EngineResult.VertexBufferCreationFailed
			Console.WriteLine("GeometryBuffer.CreateVertexBuffer: Error: " & ex.ToString())
		Finally
			If s IsNot Nothing Then s.Dispose()
		End Try
	End Sub
	Public Sub CreateIndexBuffer(indexArray As Byte(), format As DXGI.Format)
		' A null array only switches to non-indexed drawing; any existing index buffer is kept but
		' is no longer bound by Apply.
		If indexArray Is Nothing Then
			_UseIndexBuffer = False
			Return
		End If
		_UseIndexBuffer = True
		_LastError = EngineResult.OK

		Dim size As Integer
		' Only 16- and 32-bit unsigned indices are accepted; for another format the method returns
		' with _UseIndexBuffer already True and the previous buffer and length unchanged.
		Select Case format
			Case DXGI.Format.R16_UInt : size = 2
			Case DXGI.Format.R32_UInt : size = 4
			Case Else
				_LastError = EngineResult.IndexBufferCreationFailed
				Console.WriteLine("GeometryBuffer.CreateIndexBuffer: Invalid format.")
				Return
		End Select
		If _IndexBuffer IsNot Nothing Then _IndexBuffer.Dispose() : _IndexBuffer = Nothing
		_IndexFormat = format
		' The index count is bytes over index size, e.g. 12 bytes in R16_UInt gives 6 indices,
		' which is two triangles.
		_IndexLength = CInt(indexArray.Length / size)

		Dim indexDesc As New BufferDescription() With {
			.SizeInBytes = indexArray.Length,
			.Usage = ResourceUsage.Default,
			.BindFlags = BindFlags.IndexBuffer,
			.CpuAccessFlags = CpuAccessFlags.None,
			.OptionFlags = ResourceOptionFlags.None
		}

		Dim s As DataStream = Nothing
		Try
			s = New DataStream(indexArray, True, True)
			s.Position = 0
			_IndexBuffer = New Direct3D11.Buffer(_D3D11Device, s, indexDesc)
			s.Close()
		Catch ex As Exception
			_LastError = EngineResult.IndexBufferCreationFailed
			Console.WriteLine("GeometryBuffer.CreateIndexBuffer: Error: " & ex.ToString())
		Finally
			If s IsNot Nothing Then s.Dispose()
		End Try
	End Sub

	''' <summary>
	''' Buffers are released only while disposed is still False and only for a managed dispose; the
	''' base Dispose runs in every case.
	''' </summary>
	Protected Overrides Sub Dispose(disposing As Boolean)
		If Not Me.disposed Then
			If disposing Then
				If _VertexBuffer IsNot Nothing Then
					_VertexBuffer.Dispose()
				End If
				If _IndexBuffer IsNot Nothing Then
					_IndexBuffer.Dispose()
				End If
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
End Class
