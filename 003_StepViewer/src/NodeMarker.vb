Imports SlimDX
Imports SlimDX.DXGI
Imports SlimDX.Direct3D11
Imports D3D11 = SlimDX.Direct3D11
Imports DX11Engine
Imports System.Runtime.InteropServices

''' <summary>
''' Marks the shown nodes (KnotenAnzeigen) in node mode with a small cross of three lines along
''' x, y and z, as a LineList. The half length of each line is 0.005 * knoten_skalierung in view
''' units, where the whole model spans about 1; the picked node is red, the others dark blue. If
''' construction fails, the buffers stay empty and the cause is kept in LastError.
''' </summary>
Public Class NodeMarker
    Inherits DX11Engine.IsDisposable

#Region " Member Variables "

    Private _D3D11Device As SlimDX.Direct3D11.Device
    Private _D3D11Context As SlimDX.Direct3D11.DeviceContext

    Private _VertexBuffer As SlimDX.Direct3D11.Buffer
    Private _IndexBuffer As SlimDX.Direct3D11.Buffer
    ''' <summary>
    ''' Six indices per marked node.
    ''' </summary>
    Private _IndexLength As Integer

    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

#End Region

#Region " Properties "

    Public ReadOnly Property Layout() As DX11Engine.VertexLayoutType.VertexLayout
        Get
            Return DX11Engine.VertexLayoutType.VertexLayout.PositionColored
        End Get
    End Property

    Public ReadOnly Property LastError() As DX11Engine.EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

#End Region

#Region " Construtors "

    ''' <param name="ausgewaehlt">The picked node, drawn red; 0 for none.</param>
    Public Sub New(ByVal dX11Device As DX11Engine.DX11Device, ByVal ausgewaehlt As Integer)

        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Return
        End If

        _D3D11Device = dX11Device.D3D11Device
        _D3D11Context = _D3D11Device.ImmediateContext

        If Not CreateBuffers(ausgewaehlt) Then Return

        ' If the DX11Device gets disposed this Object needs to be disposed first.
        AddHandler dX11Device.Disposing, AddressOf Dispose

    End Sub

#End Region

#Region " Shown nodes "

    ''' <summary>
    ''' The nodes node mode shows and picks: with outside_modus 1 the nodes of the outside edges
    ''' in7ka, otherwise the nodes of every face that is drawn (le not 0, group not -1).
    ''' </summary>
    Public Shared Function KnotenAnzeigen() As Boolean()
        Dim zeigen(neck) As Boolean
        Dim i, k, knoten As Integer
        If outside_modus = 1 And nelka > 0 Then
            For i = 1 To nelka
                For k = 1 To 2
                    knoten = Math.Abs(in7ka(i, k))
                    If knoten > 0 And knoten <= neck Then zeigen(knoten) = True
                Next
            Next
        Else
            For i = 1 To nfla
                If le(i) = 0 Then Continue For
                If in5(le(i), 4) = -1 Then Continue For
                For k = 1 To 3
                    knoten = Math.Abs(kfl(i, k))
                    If knoten > 0 And knoten <= neck Then zeigen(knoten) = True
                Next
            Next
        End If
        Return zeigen
    End Function

#End Region

#Region " Apply / Draw "

    Public Sub Apply()

        If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidVertexOrIndexBuffer
            Console.WriteLine("NodeMarker.Apply: Invalid vertex or index buffer.")
            Return
        End If

        With _D3D11Context
            .InputAssembler.PrimitiveTopology = Direct3D11.PrimitiveTopology.LineList
            .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, CustomVertex.StrideSize(VertexLayoutType.VertexLayout.PositionColored), 0))
            .InputAssembler.SetIndexBuffer(_IndexBuffer, Format.R32_UInt, 0)
        End With

    End Sub

    Public Sub Draw()

        If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidVertexOrIndexBuffer
            Console.WriteLine("NodeMarker.Draw: Invalid vertex or index buffer.")
            Return
        End If

        _D3D11Context.DrawIndexed(_IndexLength, 0, 0)

    End Sub

#End Region

#Region " Create Buffers "

    Private Function CreateBuffers(ByVal ausgewaehlt As Integer) As Boolean

        Dim vertex As CustomVertex.PositionColored
        Dim mitte As Vector3
        Dim i, k, anzahl As Integer
        Dim groesse As Single = 0.005F * knoten_skalierung
        Dim achse() As Vector3 = {New Vector3(groesse, 0, 0), New Vector3(0, groesse, 0), New Vector3(0, 0, groesse)}
        Dim zeigen() As Boolean = KnotenAnzeigen()

        anzahl = 0
        For i = 1 To neck
            If zeigen(i) Then anzahl = anzahl + 1
        Next
        If anzahl = 0 Then
            _LastError = EngineResultType.EngineResult.NoDataFound
            Return False
        End If
        _IndexLength = anzahl * 6

        Dim vertexBufferSize As Long = _IndexLength * Marshal.SizeOf(Of CustomVertex.PositionColored)()
        Dim indexBufferSize As Long = _IndexLength * Marshal.SizeOf(Of UInt32)()
        Dim vertexDatastream As New DataStream(vertexBufferSize, True, True)
        Dim indexDatastream As New DataStream(indexBufferSize, True, True)

        Try
            vertexDatastream.Position = 0
            For i = 1 To neck
                If Not zeigen(i) Then Continue For
                mitte.X = (din8(i, 1) - xe_za) / xmaxver
                mitte.Y = (din8(i, 2) - ye_za) / xmaxver
                mitte.Z = (din8(i, 3) - ze_za) / xmaxver
                If i = ausgewaehlt Then
                    vertex.Color = New Vector3(1, 0, 0)
                Else
                    vertex.Color = New Vector3(0, 0, 0.5)
                End If
                For k = 0 To 2
                    vertex.Position = mitte - achse(k)
                    vertexDatastream.Write(vertex)
                    vertex.Position = mitte + achse(k)
                    vertexDatastream.Write(vertex)
                Next
            Next
            vertexDatastream.Position = 0
            _VertexBuffer = New D3D11.Buffer(_D3D11Device, vertexDatastream, New D3D11.BufferDescription() With {
                .SizeInBytes = vertexBufferSize,
                .Usage = D3D11.ResourceUsage.Default,
                .BindFlags = D3D11.BindFlags.VertexBuffer,
                .CpuAccessFlags = D3D11.CpuAccessFlags.None,
                .OptionFlags = D3D11.ResourceOptionFlags.None})

            indexDatastream.Position = 0
            For i = 1 To _IndexLength
                indexDatastream.Write(Of UInt32)(i - 1)
            Next
            indexDatastream.Position = 0
            _IndexBuffer = New D3D11.Buffer(_D3D11Device, indexDatastream, New D3D11.BufferDescription() With {
                .SizeInBytes = indexBufferSize,
                .Usage = D3D11.ResourceUsage.Default,
                .BindFlags = D3D11.BindFlags.IndexBuffer,
                .CpuAccessFlags = D3D11.CpuAccessFlags.None,
                .OptionFlags = D3D11.ResourceOptionFlags.None})

            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.VertexBufferCreationFailed
            Debug.Print("NodeMarker.CreateBuffers: Error: " & ex.ToString)
            Return False
        Finally
            vertexDatastream.Dispose()
            indexDatastream.Dispose()
        End Try

    End Function

#End Region

#Region " Dispose "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If Not _VertexBuffer Is Nothing Then
                    _VertexBuffer.Dispose()
                    _VertexBuffer = Nothing
                End If
                If Not _IndexBuffer Is Nothing Then
                    _IndexBuffer.Dispose()
                    _IndexBuffer = Nothing
                End If
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
