' Turns the face, corner and group arrays into a flat-shaded, colored Direct3D 11 triangle list
' through SlimDX and draws it. The constructor checks its input, fills a vertex buffer with three
' separate vertices for each visible face, then builds an index buffer that just counts upward.
' Buffer-creation failures are stored in LastError, so callers must check LastError after
' construction. A caller then calls Apply to bind topology and buffers on a context, and Draw or
' DrawFacet to issue draws. Dispose releases both buffers and is also hooked to the owning
' device's Disposing event.
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI

Public Class GeometryData
 Inherits DX11Engine.IsDisposable
 Private _D3D11Device As Direct3D11.Device
 Private _D3D11Context As Direct3D11.DeviceContext
 ''' <summary>
 ''' Starts as OK; each failure path overwrites it and nothing in this class sets it back to OK.
 ''' </summary>
 Private _LastError As DX11Engine.EngineResultType.EngineResult = DX11Engine.EngineResultType.EngineResult.OK
 Private _Layout As DX11Engine.VertexLayoutType.VertexLayout
 Private _VertexBuffer As Direct3D11.Buffer
 Private _IndexBuffer As Direct3D11.Buffer
 ''' <summary>
 ''' Number of indices Draw submits, three per triangle actually written.
 ''' </summary>
 Private _IndexLength As Integer
 Private _OutColor() As Vector3
 ''' <summary>
 ''' Counts faces emitted into the vertex buffer; it can be smaller than nfla because hidden faces
 ''' and faces of hidden groups are skipped.
 ''' </summary>
 Private _TrianglesWritten As Integer
 Public ReadOnly Property Layout As DX11Engine.VertexLayoutType.VertexLayout
  Get
   Return _Layout
  End Get
 End Property
 Public ReadOnly Property LastError As DX11Engine.EngineResultType.EngineResult
  Get
   Return _LastError
  End Get
 End Property
 Public Sub New(ByVal dX11Device As DX11Engine.DX11Device, ByVal layout As DX11Engine.VertexLayoutType.VertexLayout)
  Dim ok As Boolean
   If dX11Device Is Nothing Then
    _LastError = DX11Engine.EngineResultType.EngineResult.InvalidDevice
    Exit Sub
   End If
   ' With no faces there is nothing to upload, so construction stops before any GPU resource is
   ' created.
   If nfla = 0 Then
    _LastError = DX11Engine.EngineResultType.EngineResult.NoDataFound
    Exit Sub
   End If
   _D3D11Device = dX11Device.D3D11Device
   _D3D11Context = _D3D11Device.ImmediateContext
   _Layout = layout
   ' Only the PositionNormalColored branch assigns ok. For the other listed layouts ok keeps its
   ' default False, so the check below records VertexBufferCreationFailed.
   Select Case _Layout
    Case DX11Engine.VertexLayoutType.VertexLayout.PositionOnly
    Case DX11Engine.VertexLayoutType.VertexLayout.PositionNormal
    Case DX11Engine.VertexLayoutType.VertexLayout.PositionNormalColored
     ConvertIn5Colors()
     ok = CreateVertexBufferPNC()
    Case DX11Engine.VertexLayoutType.VertexLayout.PositionNormalTextured
    Case DX11Engine.VertexLayoutType.VertexLayout.PositionNormalColoredTextured
     ConvertIn5Colors()
    Case Else
     _LastError = DX11Engine.EngineResultType.EngineResult.UnsupportedLayout
     Exit Sub
   End Select
   ' A partly built vertex buffer is released so that a failed object holds no GPU memory.
   If Not ok Then
    If _VertexBuffer IsNot Nothing Then
     _VertexBuffer.Dispose()
     _VertexBuffer = Nothing
    End If
    _LastError = DX11Engine.EngineResultType.EngineResult.VertexBufferCreationFailed
    Exit Sub
   End If
   ' Indices follow the written triangles, not nfla: with 10 faces of which 2 are hidden, 8
   ' triangles give 24 indices.
   _IndexLength = _TrianglesWritten * 3
   ok = CreateIndexBuffer()
    If Not ok Then
      If _IndexBuffer IsNot Nothing Then
       _IndexBuffer.Dispose()
       _IndexBuffer = Nothing
      End If
      _LastError = DX11Engine.EngineResultType.EngineResult.IndexBufferCreationFailed
      Exit Sub
    End If
   ' Reached only on full success, so the device's disposal cascades to these buffers only for a
   ' usable object.
   AddHandler dX11Device.Disposing, AddressOf Me.Dispose
 End Sub
 Public Sub Apply(ByVal Context As DeviceContext)
  If Context Is Nothing Then
   _LastError = DX11Engine.EngineResultType.EngineResult.InvalidContext
   Console.WriteLine("GeometryData.Apply: Invalid context.")
  Else
   ' The passed context replaces the stored one, so later Draw and DrawFacet calls also go to it.
   _D3D11Context = Context
   Apply()
  End If
 End Sub
 Public Sub Apply()
  If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
   _LastError = DX11Engine.EngineResultType.EngineResult.InvalidVertexOrIndexBuffer
   Console.WriteLine("GeometryData.Apply: Invalid vertex or index buffer.")
   Exit Sub
  End If
  ' Every branch binds the same buffers as a triangle list and differs only in the stride for its
  ' layout. The index format R32_UInt matches the UInt32 values written by CreateIndexBuffer.
  Select Case _Layout
   Case DX11Engine.VertexLayoutType.VertexLayout.PositionOnly
    With _D3D11Context
     .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
     .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, DX11Engine.CustomVertex.StrideSize(DX11Engine.VertexLayoutType.VertexLayout.PositionOnly), 0))
     .InputAssembler.SetIndexBuffer(_IndexBuffer, Format.R32_UInt, 0)
    End With
   Case DX11Engine.VertexLayoutType.VertexLayout.PositionNormal
    With _D3D11Context
     .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
     .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, DX11Engine.CustomVertex.StrideSize(DX11Engine.VertexLayoutType.VertexLayout.PositionNormal), 0))
     .InputAssembler.SetIndexBuffer(_IndexBuffer, Format.R32_UInt, 0)
    End With
   Case DX11Engine.VertexLayoutType.VertexLayout.PositionNormalColored
    With _D3D11Context
     .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
     .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, DX11Engine.CustomVertex.StrideSize(DX11Engine.VertexLayoutType.VertexLayout.PositionNormalColored), 0))
     .InputAssembler.SetIndexBuffer(_IndexBuffer, Format.R32_UInt, 0)
    End With
   Case DX11Engine.VertexLayoutType.VertexLayout.PositionNormalTextured
    With _D3D11Context
     .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
     .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, DX11Engine.CustomVertex.StrideSize(DX11Engine.VertexLayoutType.VertexLayout.PositionNormalTextured), 0))
     .InputAssembler.SetIndexBuffer(_IndexBuffer, Format.R32_UInt, 0)
    End With
   Case DX11Engine.VertexLayoutType.VertexLayout.PositionNormalColoredTextured
    With _D3D11Context
     .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
     .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, DX11Engine.CustomVertex.StrideSize(DX11Engine.VertexLayoutType.VertexLayout.PositionNormalColoredTextured), 0))
     .InputAssembler.SetIndexBuffer(_IndexBuffer, Format.R32_UInt, 0)
    End With
   Case Else
    _LastError = DX11Engine.EngineResultType.EngineResult.UnsupportedLayout
  End Select
 End Sub
 Public Sub Draw()
  If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
   _LastError = DX11Engine.EngineResultType.EngineResult.InvalidVertexOrIndexBuffer
   Console.WriteLine("GeometryData.Draw: Invalid vertex or index buffer.")
   Exit Sub
  End If
  ' Assumes Apply has already bound the buffers on this context; it draws every written triangle
  ' starting from index 0.
  _D3D11Context.DrawIndexed(_IndexLength, 0, 0)
 End Sub
 Public Sub DrawFacet(ByVal FacetIndex As Integer)
  If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
   _LastError = DX11Engine.EngineResultType.EngineResult.InvalidVertexOrIndexBuffer
   Console.WriteLine("GeometryData.DrawFacet: Invalid vertex or index buffer.")
   Exit Sub
  End If
  ' FacetIndex is 1-based and counts written triangles, so skipped faces do not take a slot; it is
  ' clamped into 1 to nel.
  If FacetIndex < 1 Then
   FacetIndex = 1
  ElseIf FacetIndex > nel Then
   FacetIndex = nel
  End If
  ' Each triangle owns three consecutive indices, so facet 4 starts at index 4*3-3 = 9 and draws
  ' indices 9, 10 and 11.
  _D3D11Context.DrawIndexed(3, FacetIndex * 3 - 3, 0)
 End Sub
 Private Sub ConvertIn5Colors()
  Dim grup As Integer
  Dim col As Integer
  Dim R As Integer
  Dim G As Integer
  Dim B As Integer
   ' Sized ngrup+1 so groups can be indexed from 1; element 0 is never filled.
   ReDim _OutColor(ngrup)   ' Von 1 bis ngrup
   For grup = 1 To ngrup
    col = in5(grup, 6)
    ' Unpacks R*65536 + G*256 + B. For col = 66051: R = Int(66051/65536) = 1, G = Int(515/256) =
    ' 2, B = 66051 - 65536 - 512 = 3, each then divided by 255.
    R = Int(col / 65536)
    G = Int((col - R * 65536) / 256)
    B = col - (R * 65536 + G * 256)
    _OutColor(grup).X = R / 255.0
    _OutColor(grup).Y = G / 255.0
    _OutColor(grup).Z = B / 255.0
   Next grup
 End Sub
 Private Function CreateVertexBufferPNC() As Boolean
  Dim NormalVector1 As Vector3
  Dim NormalVector2 As Vector3
  Dim numberOfBytes As Long
  Dim bufferDescription As Direct3D11.BufferDescription
  Dim d3dData As DataStream = Nothing
  Dim v0 As DX11Engine.CustomVertex.PositionNormalColored
  Dim v1 As DX11Engine.CustomVertex.PositionNormalColored
  Dim v2 As DX11Engine.CustomVertex.PositionNormalColored
  Dim i1_f As Double
  Dim i2_f As Double
  Dim i3_f As Double
  Dim i As Integer
  Dim grup As Integer
   ' Sized for all nfla faces, so when faces are skipped the tail of the buffer stays unwritten
   ' and is never indexed.
   numberOfBytes = nfla * 3 * Runtime.InteropServices.Marshal.SizeOf(Of DX11Engine.CustomVertex.PositionNormalColored)
   bufferDescription = New Direct3D11.BufferDescription With {.SizeInBytes = numberOfBytes, .Usage = Direct3D11.ResourceUsage.Default, .BindFlags = Direct3D11.BindFlags.VertexBuffer, .CpuAccessFlags = Direct3D11.CpuAccessFlags.None, .OptionFlags = Direct3D11.ResourceOptionFlags.None}
   Debug.Print("CreateVertexBufferPNC: Vertex buffer size: " & numberOfBytes.ToString)
   Debug.Print("CreateVertexBufferPNC: Index buffer size: " & (nfla * 3 * Runtime.InteropServices.Marshal.SizeOf(Of UInteger)).ToString)
   Try
    ' The stream is created readable and writable so it can be filled here and then read by the
    ' Buffer constructor.
    d3dData = New DataStream(numberOfBytes, True, True)
    d3dData.Position = 0
    _TrianglesWritten = 0
    For i = 1 To nfla
     If le(i) = 0 Then Continue For  ' Face ausgeblendet: nächster Punkt
     grup = le(i)
     If in5(grup, 4) = -1 Then Continue For  ' Gruppe ist ausgeblendet: nächster Punkt
     ' Each corner's coordinates are shifted by xe_za, ye_za and ze_za and divided by xmaxver
     ' before upload.
     v0.Position.X = (din8(kfl(i, 1), 1) - xe_za) / xmaxver
     v0.Position.Y = (din8(kfl(i, 1), 2) - ye_za) / xmaxver
     v0.Position.Z = (din8(kfl(i, 1), 3) - ze_za) / xmaxver
     v1.Position.X = (din8(kfl(i, 2), 1) - xe_za) / xmaxver
     v1.Position.Y = (din8(kfl(i, 2), 2) - ye_za) / xmaxver
     v1.Position.Z = (din8(kfl(i, 2), 3) - ze_za) / xmaxver
     v2.Position.X = (din8(kfl(i, 3), 1) - xe_za) / xmaxver
     v2.Position.Y = (din8(kfl(i, 3), 2) - ye_za) / xmaxver
     v2.Position.Z = (din8(kfl(i, 3), 3) - ze_za) / xmaxver
     ' Normalenvektor errechnen:
     NormalVector1 = Vector3.Subtract(v1.Position, v0.Position)
     NormalVector2 = Vector3.Subtract(v2.Position, v0.Position)
     ' Flat shading: one normal from the cross product of the edges v0→v1 and v0→v2 is shared by
     ' all three corners, so its direction depends on the corner order in kfl.
     v0.Normal = Vector3.Normalize(Vector3.Cross(NormalVector1, NormalVector2))
     v1.Normal = v0.Normal : v2.Normal = v0.Normal
     ' Farbe:
     i1_modell = in5(grup, 7)
     i2_modell = in5(grup, 8)
     i3_modell = in5(grup, 9)
     ' Scales the group's 0-255 channels from in5 columns 7 to 9 into 0-1; for example 255, 128, 0
     ' becomes 1.0, about 0.502, 0.0.
     i1_f = i1_modell / 255.0   ' 0 - 1
     i2_f = i2_modell / 255.0   ' 0 - 1
     i3_f = i3_modell / 255.0   ' 0 - 1
     ' In edit mode the selected group, or faces with le_ngr(i) = 1 when edge_modus_an is nonzero,
     ' are painted pure red instead of their group color.
     If eg_modus >= 1 Then  ' editieren
      If edge_modus_an = 0 Then ' Gruppe ist selektiert?
       If grup = eg_ngr Then
        i1_f = 1.0 : i2_f = 0.0 : i3_f = 0.0   ' Rot
       End If
      Else ' edge_modus_an = 1 -> Kante ist selektiert?
       If le_ngr(i) = 1 Then
        i1_f = 1.0 : i2_f = 0.0 : i3_f = 0.0   ' Rot
       End If
      End If
     End If
     v0.Color = New Vector3(i1_f, i2_f, i3_f)
     v1.Color = New Vector3(i1_f, i2_f, i3_f)
     v2.Color = New Vector3(i1_f, i2_f, i3_f)

     d3dData.Write(v0)
     d3dData.Write(v1)
     d3dData.Write(v2)
     _TrianglesWritten += 1
    Next i
    ' Rewinds the stream so the buffer copies from the first vertex; without it the upload would
    ' start at the end of the written data.
    d3dData.Position = 0
    _VertexBuffer = New Direct3D11.Buffer(_D3D11Device, d3dData, bufferDescription)
    d3dData.Close()
    CreateVertexBufferPNC = True
   Catch ex As Exception
    _LastError = DX11Engine.EngineResultType.EngineResult.VertexBufferCreationFailed
    Debug.Print("CreateVertexBufferPNC: " & ex.ToString)
    CreateVertexBufferPNC = False
   Finally
    ' Runs on success and on failure, so the staging stream is always released.
    If d3dData IsNot Nothing Then d3dData.Dispose()
   End Try
 End Function
 Private Function CreateIndexBuffer() As Boolean
  Dim numberOfBytes As Long
  Dim bufferDescription As Direct3D11.BufferDescription
  Dim d3dData As DataStream = Nothing
  Dim i As Integer
   ' Uses the same nfla*3 capacity as the vertex buffer; at 4 bytes per UInt32, 10 faces need 120
   ' bytes even if fewer indices are written.
   numberOfBytes = nfla * 3 * Runtime.InteropServices.Marshal.SizeOf(Of UInteger)
   bufferDescription = New Direct3D11.BufferDescription With {.SizeInBytes = numberOfBytes, .Usage = Direct3D11.ResourceUsage.Default, .BindFlags = Direct3D11.BindFlags.IndexBuffer, .CpuAccessFlags = Direct3D11.CpuAccessFlags.None, .OptionFlags = Direct3D11.ResourceOptionFlags.None}
   Try
    d3dData = New DataStream(numberOfBytes, True, True)
    d3dData.Position = 0
    For i = 1 To _IndexLength
     ' Vertices are never shared, so the indices are just 0, 1, 2, … _IndexLength-1 in triangle
     ' order.
     d3dData.Write(Of UInt32)(i - 1)
    Next i
    d3dData.Position = 0
    _IndexBuffer = New Direct3D11.Buffer(_D3D11Device, d3dData, bufferDescription)
    d3dData.Close()
    CreateIndexBuffer = True
   Catch ex As Exception
    _LastError = DX11Engine.EngineResultType.EngineResult.IndexBufferCreationFailed
    Debug.Print("CreateIndexBuffer: Error: " & ex.ToString)
    CreateIndexBuffer = False
   Finally
    If d3dData IsNot Nothing Then d3dData.Dispose()
   End Try
 End Function
 Protected Overrides Sub Dispose(ByVal disposing As Boolean)
  ' Managed buffers are released only on an explicit Dispose; the base call still runs in every
  ' case.
  If Not Disposed Then
    If disposing Then
     If _VertexBuffer IsNot Nothing Then
      _VertexBuffer.Dispose()
      _VertexBuffer = Nothing
     End If
     If _IndexBuffer IsNot Nothing Then
      _IndexBuffer.Dispose()
      _IndexBuffer = Nothing
     End If
    End If
  End If
  MyBase.Dispose(disposing)
 End Sub
End Class
