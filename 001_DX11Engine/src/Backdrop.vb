' Builds a quad spanning -1 to 1 in X and Y at Z = 1 in a GPU vertex buffer, then binds and draws
' it on a Direct3D 11 device context. The constructor takes the device and its immediate context
' and fills the buffer once with four position-textured vertices. The buffer has default usage and
' no CPU access, so its contents are fixed after creation. A caller runs Apply, which sets
' triangle-strip topology and binds slot 0, and then Draw on the same stored context. Failures set
' LastError and print to the console instead of throwing.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class Backdrop
    Inherits IsDisposable


    Private _D3D11Device As Device
    ''' <summary>
    ''' Starts as the immediate context, and Apply(context) replaces it for good, so Draw uses
    ''' whichever context was stored last.
    ''' </summary>
    Private _D3D11Context As DeviceContext
    Private _VertexBuffer As SlimDX.Direct3D11.Buffer
    Private _LastError As EngineResultType.EngineResult


    Public ReadOnly Property Layout As VertexLayoutType.VertexLayout
        Get
            Return VertexLayoutType.VertexLayout.PositionTextured
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property


    Public Sub New(ByVal dX11Device As DX11Device)
        _LastError = EngineResultType.EngineResult.OK

        ' With no device, no buffer is created, so later Apply and Draw calls only set LastError
        ' and return.
        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("Background.New: Invalid device.")
            Exit Sub
        Else
            _D3D11Device = dX11Device.D3D11Device
            _D3D11Context = _D3D11Device.ImmediateContext
        End If

        If Not CreateVertexBuffer() Then
            Exit Sub
        End If
    End Sub

    Public Sub Apply(ByVal context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("Background.Apply: Invalid context.")
            Exit Sub
        Else
            _D3D11Context = context
        End If

        Apply()
    End Sub

    Public Sub Apply()
        If _VertexBuffer Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidVertexBuffer
            Console.WriteLine("Background.Apply: Invalid vertex buffer.")
            Exit Sub
        End If

        With _D3D11Context
            ' The strip turns four vertices into two triangles, 0-1-2 and 1-2-3.
            .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleStrip
            ' The stride comes from the PositionTextured layout, so the input assembler steps
            ' exactly one vertex at a time from offset 0.
            .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, CustomVertex.StrideSize(VertexLayoutType.VertexLayout.PositionTextured), 0))
        End With

    End Sub

    Public Sub Draw()
        If _VertexBuffer Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidVertexOrIndexBuffer
            Console.WriteLine("Background.Draw: Invalid vertex buffer.")
            Exit Sub
        End If

        ' Draws four vertices from the buffer start and relies on Apply having bound the buffer
        ' and topology on this context.
        _D3D11Context.Draw(4, 0)
    End Sub

    Private Function CreateVertexBuffer() As Boolean
        Dim vBTemp As CustomVertex.PositionTextured
        ' Four vertices times the per-vertex stride; both the stream and the buffer are sized from
        ' this value.
        Dim size As Long = 4 * CustomVertex.StrideSize(VertexLayoutType.VertexLayout.PositionTextured)

        'Create a vertex buffer.
        Dim vBDsc As New BufferDescription()
        vBDsc.SizeInBytes = CInt(size)
        vBDsc.Usage = ResourceUsage.Default
        vBDsc.BindFlags = BindFlags.VertexBuffer
        vBDsc.CpuAccessFlags = CpuAccessFlags.None
        vBDsc.OptionFlags = ResourceOptionFlags.None

        'At first create SlimDX.DataStream to get types suitable for copy data to the vertex buffer.
        'Fill vertex buffer data.
        Dim dataStream As SlimDX.DataStream = Nothing
        Try
            dataStream = New SlimDX.DataStream(size, True, True)
            dataStream.Position = &H0
            'Triangle - 1, TriangleStrip - 2
            vBTemp.Position = New Vector3(-1.0F, 1.0F, 1.0F)
            vBTemp.TexCoord.X = 0.0F
            vBTemp.TexCoord.Y = 0.0F
            dataStream.Write(vBTemp)

            vBTemp.Position = New Vector3(1.0F, 1.0F, 1.0F)
            vBTemp.TexCoord.X = 1.0F
            vBTemp.TexCoord.Y = 0.0F
            dataStream.Write(vBTemp)

            vBTemp.Position = New Vector3(-1.0F, -1.0F, 1.0F)
            vBTemp.TexCoord.X = 0.0F
            vBTemp.TexCoord.Y = 1.0F
            dataStream.Write(vBTemp)

            vBTemp.Position = New Vector3(1.0F, -1.0F, 1.0F)
            vBTemp.TexCoord.X = 1.0F
            vBTemp.TexCoord.Y = 1.0F
            dataStream.Write(vBTemp)

            ' The stream is rewound so the buffer constructor reads from the first vertex.
            dataStream.Position = &H0
            'Create the vertex buffer.
            _VertexBuffer = New SlimDX.Direct3D11.Buffer(_D3D11Device, dataStream, vBDsc)
            dataStream.Close()
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.VertexBufferCreationFailed
            Console.WriteLine("Backdrop.CreateVertexBuffer: Error: " & ex.ToString)
            Return False
        Finally
            ' Runs on success and on failure, so the stream is released even when the buffer
            ' constructor throws.
            If dataStream IsNot Nothing Then dataStream.Dispose()
        End Try
        Return True
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                ' Only the vertex buffer is released here; the device and context are left alone.
                If _VertexBuffer IsNot Nothing Then _VertexBuffer.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

End Class
