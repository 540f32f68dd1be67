' Lets Direct2D draw into a texture that the Direct3D 11 device then shows as a screen-filling
' quad. The constructor builds four things in order: a BGRA texture created on the D3D11 device
' and opened through its shared handle on the D3D10.1 device, the Direct2D and DirectWrite
' factories, a Direct2D render target over the D3D10 view, and a four-vertex strip. The two
' devices take turns on the texture through keyed mutexes that both use key 0. Request2DSurface
' and Release2DSurface bracket Direct2D drawing, and Draw acquires the D3D11 side before sampling.
' Failures are logged and stored in LastError, not thrown.
Imports System
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.Direct3D10_1
Imports SlimDX.DXGI
Imports System.Diagnostics
Imports SlimDX.Direct2D
Imports SlimDX.DirectWrite

''' <summary>
''' Represents a Direct2D render surface shared with the Direct3D 11 device.
''' </summary>
Public Class Direct2DTarget
    Inherits IsDisposable
#Region "Private Variables"
    Private _D3D11Device As SlimDX.Direct3D11.Device
    Private _D3D11Context As SlimDX.Direct3D11.DeviceContext
    Private _D3D10Device As SlimDX.Direct3D10_1.Device1
    ''' <summary>
    ''' Supplies the shared handle that lets the D3D10 device open the same texture memory as
    ''' _D3D11Texture.
    ''' </summary>
    Private _DXGIResource As SlimDX.DXGI.Resource
    Private _D3D10Texture As SlimDX.Direct3D10.Texture2D
    Private _D3D11Texture As SlimDX.Direct3D11.Texture2D
    ''' <summary>
    ''' Both mutexes wrap the one shared texture, one per device. Each side acquires and releases
    ''' key 0, so whichever side holds it has the texture to itself.
    ''' </summary>
    Private _D3D10Mutex As SlimDX.DXGI.KeyedMutex
    Private _D3D11Mutex As SlimDX.DXGI.KeyedMutex

    Private _D2DFactory As SlimDX.Direct2D.Factory
    Private _DWFactory As SlimDX.DirectWrite.Factory

    Private _DXGISurface As Surface
    Private _D2DRenderTarget As RenderTarget

    Private _SRV As SlimDX.Direct3D11.ShaderResourceView
    Private _VertexBuffer As SlimDX.Direct3D11.Buffer

    ''' <summary>
    ''' Set by any failing step and never reset after the constructor, so it reports the last
    ''' failure seen rather than the result of the last call.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult
#End Region

#Region "Properties"
    Public ReadOnly Property DirectWriteFactory As SlimDX.DirectWrite.Factory
        Get
            Return _DWFactory
        End Get
    End Property

    Public ReadOnly Property Direct2DFactory As SlimDX.Direct2D.Factory
        Get
            Return _D2DFactory
        End Get
    End Property


    ''' <summary>
    ''' Nothing if construction stopped early or a resize failed to rebuild it. Callers should draw
    ''' into it only between Request2DSurface and Release2DSurface.
    ''' </summary>
    Public ReadOnly Property D2DTarget As RenderTarget
        Get
            Return _D2DRenderTarget
        End Get
    End Property

    ''' <summary>
    ''' The vertex layout for this object.
    ''' </summary>
    Public ReadOnly Property Layout() As VertexLayoutType.VertexLayout
        Get
            ' Fixed value that matches the vertices written in CreateVertexBuffer and the stride
            ' bound in Apply.
            Return VertexLayoutType.VertexLayout.PositionTextured
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

#End Region

#Region "Constructor"
    ''' <summary>
    ''' With a Nothing device, nothing is created, so later Apply and Draw calls stop at their
    ''' vertex-buffer check.
    ''' </summary>
    Sub New(dX11Device As DX11Device, clientWidth As Integer, clientHeight As Integer)
        _LastError = EngineResultType.EngineResult.OK
        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("Direct2DTarget.New: Invalid device.")
        Else
            _D3D11Device = dX11Device.D3D11Device
            ' The immediate context is only the default; Apply(context) replaces it for later
            ' Apply and Draw calls.
            _D3D11Context = _D3D11Device.ImmediateContext
            _D3D10Device = dX11Device.D3D10Device

            ' Order matters: the render target needs both the D3D10 texture and the Direct2D
            ' factory. The first failing step exits, leaving later fields Nothing and LastError
            ' naming that step.
            If Not CreateSharedResource(clientWidth, clientHeight) Then Exit Sub
            If Not CreateFactory() Then Exit Sub
            If Not CreateRenderTarget() Then Exit Sub
            If Not CreateVertexBuffer() Then Exit Sub
        End If
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Apply the pipeline state.
    ''' </summary>
    ''' <param name="context">The <c>DeviceContext</c> being used.</param>
    ''' <remarks>This overload is used in thread code.</remarks>
    Public Sub Apply(context As SlimDX.Direct3D11.DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("ChildView.Apply: Invalid context.")
        Else
            ' Stored so that the parameterless Apply and Draw act on this context from now on.
            _D3D11Context = context
            Apply()
        End If
    End Sub

    ''' <summary>
    ''' Apply the pipeline state.
    ''' </summary>
    ''' <remarks>This overload is used in non-thread code.</remarks>
    Public Sub Apply()
        If _VertexBuffer Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidVertexBuffer
            Console.WriteLine("Direct2DTarget.Apply: Invalid vertex buffer.")
            Exit Sub
        End If

        With _D3D11Context
            ' Four vertices as a strip give two triangles covering the whole quad.
            .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleStrip
            ' Slot 0, offset 0. The stride must match the PositionTextured vertices the buffer was
            ' filled with.
            .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, CustomVertex.StrideSize(VertexLayoutType.VertexLayout.PositionTextured), 0))
        End With
    End Sub

    ''' <summary>
    ''' Only binds the texture and issues the draw, so Apply must already have set topology and
    ''' vertex buffer on the same context.
    ''' </summary>
    Public Sub Draw()
        If _VertexBuffer Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidVertexBuffer
            Console.WriteLine("Direct2DTarget.Draw: Invalid vertex buffer.")
            Exit Sub
        End If

        Dim toBeRenderedBlock As ShaderResourceView = Nothing
        Dim acquired As Boolean = False
        Try
            ' Waits up to 100 ms for key 0. If the Direct2D side still holds it, this times out
            ' and the frame is skipped. Exiting here still runs Finally, but acquired is False, so
            ' nothing is released.
            If _D3D11Mutex.Acquire(0, 100) <> SlimDX.ResultCode.Success Then
                _LastError = EngineResultType.EngineResult.Exception
                Debug.Print("Direct2DTarget.Draw: Shared texture not acquired.")
                Exit Sub
            End If
            ' Set only after a successful acquire, so Finally never releases a mutex this call
            ' does not hold.
            acquired = True
            ' A new view is built for every draw and disposed in Finally. It goes to pixel-shader
            ' slot 0.
            toBeRenderedBlock = New ShaderResourceView(_D3D11Device, _D3D11Texture)
            _D3D11Context.PixelShader.SetShaderResource(toBeRenderedBlock, 0)
            _D3D11Context.Draw(4, 0)
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.Exception
            Debug.Print("Direct2DTarget.Apply: Error: " & ex.ToString)
        Finally
            If toBeRenderedBlock IsNot Nothing Then toBeRenderedBlock.Dispose()
            If acquired Then _D3D11Mutex.Release(0)
        End Try
    End Sub

    ''' <summary>
    ''' Call before drawing with D2DTarget. A timeout is only logged and recorded in LastError; no
    ''' flag records whether the acquire succeeded.
    ''' </summary>
    Public Sub Request2DSurface()
        Try
            If _D3D10Mutex.Acquire(0, 100) <> SlimDX.ResultCode.Success Then
                _LastError = EngineResultType.EngineResult.Exception
                Console.WriteLine("Direct2DTarget.Request2DSurface: Shared texture not acquired.")
            End If
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.Exception
            Console.WriteLine("Direct2DTarget.Request2DSurface: Error: " & ex.ToString)
        End Try
    End Sub

    Public Sub Release2DSurface()
        Try
            ' Releasing key 0 is what lets the D3D11 Acquire(0, ...) in Draw succeed.
            _D3D10Mutex.Release(0)
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.Exception
            Console.WriteLine("Direct2DTarget.Release2DSurface: Error: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Recreates the shared resource and render target for the new client size.
    ''' </summary>
    Public Sub OnResize(clientWidth As Integer, clientHeight As Integer)
        ' Disposes dependents before the objects they wrap, and sets each field to Nothing so
        ' Dispose will not release them a second time. Factories and the vertex buffer are kept
        ' because the quad spans -1..1 in clip space, which fits any size.
        If _D2DRenderTarget IsNot Nothing Then _D2DRenderTarget.Dispose() : _D2DRenderTarget = Nothing
        If _DXGISurface IsNot Nothing Then _DXGISurface.Dispose() : _DXGISurface = Nothing
        If _D3D10Mutex IsNot Nothing Then _D3D10Mutex.Dispose() : _D3D10Mutex = Nothing
        If _D3D11Mutex IsNot Nothing Then _D3D11Mutex.Dispose() : _D3D11Mutex = Nothing
        If _DXGIResource IsNot Nothing Then _DXGIResource.Dispose() : _DXGIResource = Nothing
        If _D3D10Texture IsNot Nothing Then _D3D10Texture.Dispose() : _D3D10Texture = Nothing
        If _D3D11Texture IsNot Nothing Then _D3D11Texture.Dispose() : _D3D11Texture = Nothing

        ' If the texture cannot be rebuilt, the render target is not recreated and D2DTarget stays
        ' Nothing.
        If Not CreateSharedResource(clientWidth, clientHeight) Then Exit Sub
        If Not CreateRenderTarget() Then Exit Sub
    End Sub
#End Region

#Region "Private Methods"
    Private Function CreateFactory() As Boolean
        Try
            ' A single-threaded factory, so objects made from it should be used from one thread
            ' only.
            _D2DFactory = New SlimDX.Direct2D.Factory(SlimDX.Direct2D.FactoryType.SingleThreaded, DebugLevel.Information)
            _DWFactory = New SlimDX.DirectWrite.Factory(SlimDX.DirectWrite.FactoryType.Isolated)
            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.FactoryCreationFailed
            Console.WriteLine("Direct2DTarget.CreateFactory: Error: " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the shared resource used by DX10 and DX11.
    ''' </summary>
    Private Function CreateSharedResource(clientWidth As Integer, clientHeight As Integer) As Boolean
        Dim desc As New Texture2DDescription
        desc.Width = clientWidth
        desc.Height = clientHeight
        desc.MipLevels = 1
        desc.ArraySize = 1
        ' BGRA with both ShaderResource and RenderTarget binds: Direct2D writes it through the
        ' D3D10 view and D3D11 samples it in Draw.
        desc.Format = Format.B8G8R8A8_UNorm
        desc.SampleDescription = New SampleDescription(1, 0)
        desc.Usage = ResourceUsage.Default
        desc.BindFlags = BindFlags.ShaderResource Or BindFlags.RenderTarget
        desc.CpuAccessFlags = 0
        ' KeyedMutex makes the texture shareable between devices and provides the mutex that both
        ' KeyedMutex objects wrap. A zero client size makes texture creation fail, which lands in
        ' the Catch.
        desc.OptionFlags = ResourceOptionFlags.KeyedMutex

        Try
            _D3D11Texture = New Texture2D(_D3D11Device, desc)
            _DXGIResource = New SlimDX.DXGI.Resource(_D3D11Texture)
            ' Opens the same memory on the D3D10.1 device; no copy is made.
            _D3D10Texture = _D3D10Device.OpenSharedResource(Of SlimDX.Direct3D10.Texture2D)(_DXGIResource.SharedHandle)
            _D3D10Mutex = New KeyedMutex(_D3D10Texture)
            _D3D11Mutex = New KeyedMutex(_D3D11Texture)
            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.ResourceCreationFailed
            Console.WriteLine("Direct2DTarget.CreateSharedResource: Error: " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Create render target.
    ''' </summary>
    Private Function CreateRenderTarget() As Boolean
        Dim rtp As New RenderTargetProperties
        rtp.MinimumFeatureLevel = SlimDX.Direct2D.FeatureLevel.Direct3D10
        rtp.Type = RenderTargetType.Hardware
        rtp.Usage = SlimDX.Direct2D.RenderTargetUsage.None
        ' Unknown format takes the surface's own format; alpha is stored premultiplied.
        rtp.PixelFormat = New SlimDX.Direct2D.PixelFormat(SlimDX.DXGI.Format.Unknown, SlimDX.Direct2D.AlphaMode.Premultiplied)
        Try
            ' FromDXGI needs a DXGI surface, so the D3D10 view of the shared texture becomes the
            ' surface Direct2D draws into.
            _DXGISurface = _D3D10Texture.AsSurface()
            _D2DRenderTarget = SlimDX.Direct2D.RenderTarget.FromDXGI(_D2DFactory, _DXGISurface, rtp)
            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.RenderTargetCreationFailed
            Console.WriteLine("Direct2DTarget.CreateRenderTarget: Error: " & ex.ToString)
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Creates vertices for the rectangle.
    ''' </summary>
    Private Function CreateVertexBuffer() As Boolean
        ' Four vertices times the layout stride; for example, a 20-byte stride gives 80 bytes.
        Dim FVFSize As Long = 4 * CustomVertex.StrideSize(VertexLayoutType.VertexLayout.PositionTextured)
        Dim vbd As New BufferDescription()
        vbd.SizeInBytes = FVFSize
        vbd.Usage = ResourceUsage.Default
        vbd.BindFlags = BindFlags.VertexBuffer
        vbd.CpuAccessFlags = CpuAccessFlags.None
        vbd.OptionFlags = ResourceOptionFlags.None

        Dim vs As DataStream = Nothing
        Try
            vs = New DataStream(FVFSize, True, True)
            vs.Position = 0

            Dim x As New CustomVertex.PositionTextured
            ' Order is top-left, top-right, bottom-left, bottom-right, as the strip needs. Texture
            ' v grows downward, so clip-space top samples texture row 0.
            x.Position = New Vector3(-1, 1, 0)
            x.TexCoord = New Vector2(0, 0)
            vs.Write(x)

            x.Position = New Vector3(1, 1, 0)
            x.TexCoord = New Vector2(1, 0)
            vs.Write(x)

            x.Position = New Vector3(-1, -1, 0)
            x.TexCoord = New Vector2(0, 1)
            vs.Write(x)

            x.Position = New Vector3(1, -1, 0)
            x.TexCoord = New Vector2(1, 1)
            vs.Write(x)

            ' Rewound because the buffer is filled from the stream's current position.
            vs.Position = 0

            _VertexBuffer = New SlimDX.Direct3D11.Buffer(_D3D11Device, vs, vbd)

            vs.Close()

            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.VertexBufferCreationFailed
            Console.WriteLine("Direct2DTarget.CreateVertexBuffer: Error: " & ex.ToString)
            Return False
        Finally
            ' Also runs on the exception path, so the stream is freed whether or not the buffer
            ' was created.
            If vs IsNot Nothing Then vs.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Releases unmanaged resources used by this object.
    ''' </summary>
    ''' <param name="disposing">Flag indicating if both managed and unmanaged or just unmanaged resources are to be deallocated.</param>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The base class's disposed flag stops a second pass. Unlike OnResize, this also frees the
        ' factories and vertex buffer.
        If Not disposed Then
            If disposing Then
                If _SRV IsNot Nothing Then _SRV.Dispose()
                If _VertexBuffer IsNot Nothing Then _VertexBuffer.Dispose()

                If _D2DRenderTarget IsNot Nothing Then _D2DRenderTarget.Dispose()
                If _DXGISurface IsNot Nothing Then _DXGISurface.Dispose()

                If _DWFactory IsNot Nothing Then _DWFactory.Dispose()
                If _D2DFactory IsNot Nothing Then _D2DFactory.Dispose()

                If _D3D10Mutex IsNot Nothing Then _D3D10Mutex.Dispose()
                If _D3D11Mutex IsNot Nothing Then _D3D11Mutex.Dispose()
                If _DXGIResource IsNot Nothing Then _DXGIResource.Dispose()
                If _D3D10Texture IsNot Nothing Then _D3D10Texture.Dispose()
                If _D3D11Texture IsNot Nothing Then _D3D11Texture.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub
#End Region
End Class
