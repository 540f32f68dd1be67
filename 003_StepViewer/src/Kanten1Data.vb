Imports SlimDX
Imports SlimDX.DXGI
Imports SlimDX.Direct3D11
Imports D3D11 = SlimDX.Direct3D11
Imports DX11Engine
Imports System.Runtime.InteropServices

''' <summary>
''' The part Kanten1Data and NodeMarker share: lines as a LineList of PositionColored vertices,
''' two per line, with the indices 0, 1, 2 ... for them. A subclass counts its lines and writes
''' their vertices; its constructor calls CreateBuffers. If construction fails, or no line is
''' left, the buffers stay empty and the cause is kept in LastError.
''' </summary>
Public MustInherit Class LineListData
    Inherits DX11Engine.IsDisposable

#Region " Member Variables "

    Private _D3D11Device As SlimDX.Direct3D11.Device
    Private _D3D11Context As SlimDX.Direct3D11.DeviceContext

    Private _VertexBuffer As SlimDX.Direct3D11.Buffer
    Private _IndexBuffer As SlimDX.Direct3D11.Buffer
    ''' <summary>
    ''' Two indices per line written.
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

#Region " Apply / Draw "

    Public Sub Apply()

        If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidVertexOrIndexBuffer
            Console.WriteLine(Me.GetType().Name & ".Apply: Invalid vertex or index buffer.")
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
            Console.WriteLine(Me.GetType().Name & ".Draw: Invalid vertex or index buffer.")
            Return
        End If

        _D3D11Context.DrawIndexed(_IndexLength, 0, 0)

    End Sub

#End Region

#Region " Create Buffers "

    ''' <summary>
    ''' The number of lines to draw; 0 leaves the buffers empty.
    ''' </summary>
    Protected MustOverride Function LineCount() As Integer

    ''' <summary>
    ''' Writes two vertices per line, in view coordinates as GeometryData writes the faces.
    ''' </summary>
    Protected MustOverride Sub WriteVertices(ByVal vertexDatastream As DataStream)

    Protected Sub CreateBuffers(ByVal dX11Device As DX11Engine.DX11Device)

        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Return
        End If

        _D3D11Device = dX11Device.D3D11Device
        _D3D11Context = _D3D11Device.ImmediateContext

        ' The lines to draw are counted first, since a zero-byte buffer cannot be created.
        _IndexLength = LineCount() * 2
        If _IndexLength = 0 Then
            _LastError = EngineResultType.EngineResult.NoDataFound
            Return
        End If

        Dim vertexDatastream As New DataStream(_IndexLength * Marshal.SizeOf(Of CustomVertex.PositionColored)(), True, True)
        Dim indexDatastream As New DataStream(_IndexLength * Marshal.SizeOf(Of UInt32)(), True, True)
        Dim i As Integer

        Try
            vertexDatastream.Position = 0
            WriteVertices(vertexDatastream)
            _VertexBuffer = NewBuffer(vertexDatastream, D3D11.BindFlags.VertexBuffer)

            indexDatastream.Position = 0
            For i = 1 To _IndexLength
                indexDatastream.Write(Of UInt32)(i - 1)
            Next
            _IndexBuffer = NewBuffer(indexDatastream, D3D11.BindFlags.IndexBuffer)
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.VertexBufferCreationFailed
            Debug.Print(Me.GetType().Name & ".CreateBuffers: Error: " & ex.ToString)
            Return
        Finally
            vertexDatastream.Dispose()
            indexDatastream.Dispose()
        End Try

        ' If the DX11Device gets disposed this Object needs to be disposed first.
        AddHandler dX11Device.Disposing, AddressOf Dispose

    End Sub

    ''' <summary>
    ''' A buffer of the whole stream, bound as given.
    ''' </summary>
    Private Function NewBuffer(ByVal datastream As DataStream, ByVal bindFlags As D3D11.BindFlags) As D3D11.Buffer
        datastream.Position = 0
        Return New D3D11.Buffer(_D3D11Device, datastream, New D3D11.BufferDescription() With {
            .SizeInBytes = datastream.Length,
            .Usage = D3D11.ResourceUsage.Default,
            .BindFlags = bindFlags,
            .CpuAccessFlags = D3D11.CpuAccessFlags.None,
            .OptionFlags = D3D11.ResourceOptionFlags.None})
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

''' <summary>
''' Draws the model's edge lines in7ka(1..nelka), as hidden_line.kanten_bestimmen finds them, as a
''' black LineList ("with Edges"). An edge whose face is hidden (le = 0 or its group -1) is left
''' out. If construction fails, or no edge is left, the buffers stay empty and the cause is kept
''' in LastError.
''' </summary>
Public Class Kanten1Data
    Inherits LineListData

    ''' <summary>
    ''' Colour of every line, red, green, blue from 0 to 1.
    ''' </summary>
    Private _Farbe As Vector3

#Region " Construtors "

    Public Sub New(ByVal dX11Device As DX11Engine.DX11Device)
        Me.New(dX11Device, New Vector3(0, 0, 0))
    End Sub

    Protected Sub New(ByVal dX11Device As DX11Engine.DX11Device, ByVal farbe As Vector3)
        _Farbe = farbe
        CreateBuffers(dX11Device)
    End Sub

#End Region

#Region " Lines "

    Protected Overrides Function LineCount() As Integer
        Dim i, anzahl As Integer
        anzahl = 0
        For i = 1 To nelka
            If kante_zeigen(i) Then anzahl = anzahl + 1
        Next
        Return anzahl
    End Function

    Protected Overrides Sub WriteVertices(ByVal vertexDatastream As DataStream)
        Dim vertex As CustomVertex.PositionColored
        Dim i, k As Integer
        For i = 1 To nelka
            If Not kante_zeigen(i) Then Continue For
            For k = 1 To 2
                vertex.Position = sichtkoordinaten(in7ka(i, k))
                vertex.Color = _Farbe
                vertexDatastream.Write(vertex)
            Next
        Next
    End Sub

    ''' <summary>
    ''' An edge is shown unless it is removed (both nodes equal, as fla_search2c marks it) or its
    ''' face is hidden.
    ''' </summary>
    Private Function kante_zeigen(ByVal i As Integer) As Boolean
        Dim flaeche As Integer
        If in7ka(i, 1) = in7ka(i, 2) Then Return False
        If in7ka(i, 1) <= 0 Or in7ka(i, 2) <= 0 Then Return False
        flaeche = in7ka(i, 3)
        If flaeche > 0 And flaeche <= nfla Then
            If le(flaeche) = 0 Then Return False
            If in5(le(flaeche), 4) = -1 Then Return False
        End If
        Return True
    End Function

#End Region

End Class
