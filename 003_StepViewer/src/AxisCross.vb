Imports SlimDX
Imports SlimDX.Windows
Imports SlimDX.D3DCompiler

Imports SlimDX.DXGI

Imports SlimDX.Direct3D11

Imports D3D11 = SlimDX.Direct3D11
Imports DX11Engine
Imports System.Runtime.InteropServices

''' <summary>
''' Draws line segments between pairs of model points as a LineList. If construction fails, the
''' buffers stay empty and the cause is kept in LastError.
''' </summary>
Public Class AxisCross
    Inherits DX11Engine.IsDisposable


#Region " Member Variables "

    ' Reference DX11Device
    Private _D3D11Device As SlimDX.Direct3D11.Device
    Private _D3D11Context As SlimDX.Direct3D11.DeviceContext

    ' Buffers
    Private _VertexBuffer As SlimDX.Direct3D11.Buffer
    Private _IndexBuffer As SlimDX.Direct3D11.Buffer
    ''' <summary>
    ''' Number of indices drawn. It is (nelka + 3) * 2, the same count the vertex buffer is sized
    ''' for.
    ''' </summary>
    Private _IndexLength As Integer

    ' Layout
    Private _Layout As VertexLayoutType.VertexLayout

    ' Stores the last reported error that occured
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

#End Region

#Region " Properties "

    ''' <summary>
    ''' The Layout used for this Object
    ''' </summary>
    Public ReadOnly Property Layout() As DX11Engine.VertexLayoutType.VertexLayout
        Get
            ' Always PositionColored, matching the stride set in Apply and the vertex type written
            ' to the buffer.
            Return DX11Engine.VertexLayoutType.VertexLayout.PositionColored
        End Get
    End Property

    ''' <summary>
    ''' The last reported error that occured.
    ''' </summary>
    Public ReadOnly Property LastError() As DX11Engine.EngineResultType.EngineResult
        Get
            ' Only set on failure and never reset to OK, so it holds the most recent error.
            Return _LastError
        End Get
    End Property

#End Region

#Region " Methods "

#Region " Construtors "

    ''' <summary>
    ''' Initalizes a new instance of this Class.
    ''' </summary>
    ''' <param name="dX11Device">The DX11Device this Object shall be bound to.</param>
    Public Sub New(ByVal dX11Device As DX11Engine.DX11Device)

        ' Validate
        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Return
        End If

        'Anzahl der Elemente berechnen
        If nelka = 0 Then

            ' With no elements there is nothing to draw, so no buffers are created.
            _LastError = EngineResultType.EngineResult.NoDataFound
            Exit Sub
        End If


        ' Get the D3D11Device from the dX11Device (we store a reference, no copy)
        _D3D11Device = dX11Device.D3D11Device

        ' Set the D3D11DeviceContext to the immediate context as default
        _D3D11Context = _D3D11Device.ImmediateContext

        ' The device and context must be set before this, since buffer creation uses _D3D11Device.
        If Not CreateVertexBuffer() Then
            _LastError = EngineResultType.EngineResult.VertexBufferCreationFailed
            Return
        End If

        ' On failure the vertex buffer already exists and is only released when Dispose is called.
        If Not CreateIndexBuffer() Then
            _LastError = EngineResultType.EngineResult.IndexBufferCreationFailed
            Return
        End If


        ' If the DX11Device gets disposed this Object needs to be disposed first.
        AddHandler dX11Device.Disposing, AddressOf Dispose

    End Sub

#End Region

#Region " Apply "

    ''' <summary>
    ''' Applies the resources to the given context.
    ''' </summary>
    ''' <param name="context">The context to apply on.</param>
    Public Sub Apply(ByVal context As SlimDX.Direct3D11.DeviceContext)

        If context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("AxisCross.Apply: Invalid context.")
            Return
        End If

        ' Set the context
        _D3D11Context = context
        ' The stored context is also the one Draw uses afterwards.
        Apply()

    End Sub

    ''' <summary>
    ''' Applies the resources to the immediate context as default or to the last otherwise given context.
    ''' </summary>
    Public Sub Apply()

        ' Buffers are missing when construction failed or after Dispose.
        If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidVertexOrIndexBuffer
            Console.WriteLine("AxisCross.Apply: Invalid vertex or index buffer.")
            Return
        End If

        With _D3D11Context

            ' Set primitive topology
            .InputAssembler.PrimitiveTopology = Direct3D11.PrimitiveTopology.LineList

            ' Set buffers
            .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, CustomVertex.StrideSize(VertexLayoutType.VertexLayout.PositionColored), 0))
            ' Set index buffer
            .InputAssembler.SetIndexBuffer(_IndexBuffer, SlimDX.DXGI.Format.R16_UInt, 0)


        End With

    End Sub

#End Region

#Region " Draw "

    ''' <summary>
    ''' Draws the resource using the previously set context.
    ''' </summary>
    Public Sub Draw()

        ' Expects Apply to have bound topology and buffers to the same context beforehand.
        If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidVertexOrIndexBuffer
            Console.WriteLine("AxisCross.Draw: Invalid vertex or index buffer.")
            Return
        End If

        ' Draw primitive
        _D3D11Context.DrawIndexed(_IndexLength, 0, 0)

    End Sub

#End Region

#Region " Create Buffers "

    ''' <summary>
    ''' Creates the Vertexbuffer.
    ''' </summary>
    Private Function CreateVertexBuffer() As Boolean

        Dim vertex As CustomVertex.PositionColored

        ' Create VertexBuffer
        Dim vertexBufferSize As Long = (nelka + 3) * 2 * Marshal.SizeOf(Of CustomVertex.PositionColored)()

        ' Default usage with no CPU access, so the contents are fixed once created from the
        ' stream.
        Dim vertexBufferDescription As New SlimDX.Direct3D11.BufferDescription() With {
            .SizeInBytes = vertexBufferSize,
            .Usage = SlimDX.Direct3D11.ResourceUsage.Default,
            .BindFlags = SlimDX.Direct3D11.BindFlags.VertexBuffer,
            .CpuAccessFlags = SlimDX.Direct3D11.CpuAccessFlags.None,
            .OptionFlags = SlimDX.Direct3D11.ResourceOptionFlags.None
        }

        ' Sized exactly like the buffer description, since the buffer is initialised from this
        ' stream.
        Dim vertexDatastream As New DataStream(vertexBufferSize, True, True)

        Try
            ' Write vertices to datastream
            vertexDatastream.Position = 0

            Dim Index0 As Integer
            Dim Index1 As Integer

            ' Each element writes two vertices, the points in7ka(i, 1) and in7ka(i, 2), which the
            ' LineList joins as one segment.
            For i As Integer = 1 To nelka

                'Direction x
                Index0 = in7ka(i, 1)
                ' Coordinates are shifted by xe_za, ye_za and ze_za and scaled by xmaxver. For
                ' example, 150 with offset 50 and scale 100 gives 1.0.
                vertex.Position.X = (din8(Index0, 1) - xe_za) / xmaxver 'mavi
                vertex.Position.Y = (din8(Index0, 2) - ye_za) / xmaxver 'sari
                vertex.Position.Z = (din8(Index0, 3) - ze_za) / xmaxver 'yesil
                ' All lines are drawn black.
                vertex.Color = New Vector3(0, 0, 0)
                vertexDatastream.Write(vertex)

                'Direction y
                Index1 = in7ka(i, 2)
                vertex.Position.X = (din8(Index1, 1) - xe_za) / xmaxver 'mavi
                vertex.Position.Y = (din8(Index1, 2) - ye_za) / xmaxver 'sari
                vertex.Position.Z = (din8(Index1, 3) - ze_za) / xmaxver 'yesil
                vertex.Color = New Vector3(0, 0, 0)
                vertexDatastream.Write(vertex)

            Next

            ' Rewind so the buffer reads the vertices from the start.
            vertexDatastream.Position = 0

            ' Create the buffers from the datastreams
            _VertexBuffer = New D3D11.Buffer(_D3D11Device, vertexDatastream, vertexBufferDescription)

            ' Close streams to free resources
            vertexDatastream.Close()

            Return True
        Catch ex As Exception

            ' Debug.Print only writes in debug builds, so release callers see just the False
            ' result.
            Debug.Print("AxisCross.CreateVertexBuffer: Error: " & ex.ToString)

            Return False

        Finally
            ' Runs on every path, including success.
            If Not vertexDatastream Is Nothing Then
                vertexDatastream.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Creates the IndexBuffer.
    ''' </summary>
    Private Function CreateIndexBuffer() As Boolean

        ' Create IndexBuffer
        _IndexLength = (nelka + 3) * 2

        ' Two bytes per index, matching the R16_UInt format set in Apply.
        Dim indexBufferSize As Long = _IndexLength * Marshal.SizeOf(Of UInt16)()

        Dim indexBufferDescription As New SlimDX.Direct3D11.BufferDescription() With {
            .SizeInBytes = indexBufferSize,
            .Usage = SlimDX.Direct3D11.ResourceUsage.Default,
            .BindFlags = SlimDX.Direct3D11.BindFlags.IndexBuffer,
            .CpuAccessFlags = SlimDX.Direct3D11.CpuAccessFlags.None,
            .OptionFlags = SlimDX.Direct3D11.ResourceOptionFlags.None
        }

        Dim indexDatastream As New DataStream(indexBufferSize, True, True)

        Try

            indexDatastream.Position = 0

            Dim i As Integer
            ' Indices run from 0 to _IndexLength - 1 in order, so vertex k is drawn as vertex k.
            ' For example, nelka = 2 gives indices 0 to 9.
            For i = 1 To (nelka + 3) * 2

                ' A value above 65535 throws on conversion, and the Catch turns that into a False
                ' result.
                indexDatastream.Write(CType(i - 1, UInt16))

            Next

            indexDatastream.Position = 0

            ' Create the buffer from the datastream
            _IndexBuffer = New D3D11.Buffer(_D3D11Device, indexDatastream, indexBufferDescription)

            ' Close the datastream to free resources
            indexDatastream.Close()


            Return True
        Catch ex As Exception

            Debug.Print("AxisCross.CreateIndexBuffer: Error: " & ex.ToString)

            Return False

        Finally
            If Not indexDatastream Is Nothing Then
                indexDatastream.Dispose()
            End If
        End Try

    End Function

#End Region

#Region " Dispose "

    ''' <summary>
    ''' Unmanaged resources are being freed here.
    ''' </summary>
    ''' <param name="disposing"></param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' Buffers are freed only once, and only when disposing is True.
        If Not Me.disposed Then
            If disposing Then
                ' Dispose managed resources

                ' Dispose buffers
                If Not _VertexBuffer Is Nothing Then

                    _VertexBuffer.Dispose()
                    ' Cleared so Apply and Draw report a missing buffer instead of using a freed
                    ' one.
                    _VertexBuffer = Nothing
                End If

                If Not _IndexBuffer Is Nothing Then

                    _IndexBuffer.Dispose()
                    _IndexBuffer = Nothing
                End If

            End If

        End If

        ' The base class is always called, even on a repeated call.
        MyBase.Dispose(disposing) ' Call the Dispose() of the parent Class.

    End Sub
#End Region
   
#End Region

End Class
