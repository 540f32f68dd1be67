' Renders a child view into its own offscreen texture and then draws that texture as a rectangle
' inside a parent viewport. The constructor converts the child's pixel origin and size into the
' parent's normalized device coordinates (NDC). It then creates one texture exposed both as a
' render target and as a shader resource, and builds a four-vertex quad at that NDC position. A
' caller renders into BufferRTV (Clear helps here), then calls Apply to bind the quad and texture,
' then Draw, with suitable shaders already bound. Failures are recorded in LastError and logged
' rather than thrown. OnResize moves or rescales only the quad; the texture keeps its size.
Imports SlimDX
Imports SlimDX.DXGI
Imports SlimDX.Direct3D11
Imports SlimDX.D3DCompiler
Imports System.Drawing

Public Class ChildViewTarget
    Inherits IsDisposable

#Region " Private Members "

    Private _D3D11Device As Direct3D11.Device
    Private _D3D11Context As DeviceContext
    Private _RTV As RenderTargetView
    Private _SRV As ShaderResourceView

    ''' <summary>
    ''' Origin is always 0,0 and the size is the child's pixel size; it sets the texture dimensions
    ''' and the NDC extent recomputed in OnResize.
    ''' </summary>
    Private _ViewPort As Viewport   'Child viewport

    'Buffers
    Private _VertexBuffer As Buffer
    ''' <summary>
    ''' Quad's top-left corner in parent NDC; NDC y grows upward, so a pixel row Y maps to 1 -
    ''' Y*2/parentHeight.
    ''' </summary>
    Private _NdcTop, _NdcLeft As Single
    ''' <summary>
    ''' NDC extent of the quad; the height is measured downward from _NdcTop.
    ''' </summary>
    Private _NdcHeight, _NdcWidth As Single

    ''' <summary>
    ''' Holds the last failure only; nothing in this class resets it back to OK.
    ''' </summary>
    Private _LastError As EngineResult = EngineResult.OK
#End Region

#Region " Public Properties "
    Public ReadOnly Property BufferRTV As RenderTargetView
        Get
            Return _RTV
        End Get
    End Property

    Public ReadOnly Property BufferSRV As ShaderResourceView
        Get
            Return _SRV
        End Get
    End Property

    Public ReadOnly Property TargetVP As Viewport
        Get
            Return _ViewPort
        End Get
    End Property

    Public ReadOnly Property Height As Integer
        Get
            Return _ViewPort.Height
        End Get
    End Property

    Public ReadOnly Property Width As Integer
        Get
            Return _ViewPort.Width
        End Get
    End Property

    Public ReadOnly Property Layout As VertexLayout
        Get
            Return VertexLayout.PositionTextured
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResult 'Read-only
        Get
            Return _LastError
        End Get
    End Property

#End Region

#Region " Constructors and Destructor "

    ''' <summary>
    ''' With no device the constructor returns early and leaves every resource Nothing, so callers
    ''' should check LastError; Apply and Draw then report an error instead of drawing.
    ''' </summary>
    Public Sub New(dX11Device As DX11Device, cOrigin As Point, cSize As Size, parent As Viewport)
        If (dX11Device Is Nothing) Then
            _LastError = EngineResult.InvalidDevice
            Console.WriteLine("ChildViewTarget.New: Invalid device.")
            Return
        End If
        _D3D11Device = dX11Device.D3D11Device
        _D3D11Context = _D3D11Device.ImmediateContext
        Dim vHt As Single
        Dim vWd As Single

        ' Example: parent 800x600, origin (200,150), size (400,300) gives top 0.5, left -0.5,
        ' height 1.0, width 1.0, so the quad spans x -0.5..0.5 and y 0.5..-0.5.
        vHt = 2.0F / parent.Height
        vWd = 2.0F / parent.Width
        _NdcTop = 1.0F - vHt * cOrigin.Y
        _NdcLeft = -1.0F + vWd * cOrigin.X
        _NdcHeight = vHt * cSize.Height
        _NdcWidth = vWd * cSize.Width

        _ViewPort = New Viewport(0, 0, cSize.Width, cSize.Height)


        ' If the texture fails, the vertex buffer is never built.
        If Not CreateTextureViews() Then
            Return
        End If
        If Not CreateVertexBuffer() Then
            Return
        End If
    End Sub

#End Region

#Region " Public Methods "
    ' This can be used to render to a child target
    Public Sub Clear(context As DeviceContext, clearColor As Color4)
        If context Is Nothing Then
            _LastError = EngineResult.InvalidContext
            Console.WriteLine("ChildViewTarget.Clear: Invalid context.")
            Return
        End If
        ' The context passed in is kept and reused by the parameterless Clear, Apply and Draw.
        _D3D11Context = context
        _D3D11Context.ClearRenderTargetView(_RTV, clearColor)
    End Sub

    ''' <summary>
    ''' Uses the stored context, which is the device's immediate context until a context overload
    ''' replaces it.
    ''' </summary>
    Public Sub Clear(clearColor As Color4)  'If already set from an Apply() call
        _D3D11Context.ClearRenderTargetView(_RTV, clearColor)
    End Sub

    'With a base device and context, to draw this prepare to draw with an Apply() call...
    Public Sub Apply(context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResult.InvalidContext
            Console.WriteLine("ChildViewTarget.Apply: Invalid context.")
            Return
        End If
        _D3D11Context = context
        Apply()
    End Sub

    'The Apply() call with a valid context sets up a target render state...
    Public Sub Apply()
        ' Either one missing means creation in the constructor or OnResize failed.
        If _VertexBuffer Is Nothing Or _SRV Is Nothing Then
            _LastError = EngineResult.InvalidVertexOrIndexBuffer
            Console.WriteLine("ChildViewTarget.Apply: Invalid vertex buffer or resource view.")
            Return
        End If
        'Set specifics for this viewport's shaders (use viewport vs state since it is a collective)
        With _D3D11Context
            .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleStrip
            .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, CustomVertex.StrideSize(VertexLayout.PositionTextured), 0))
            ' Reads the same texture that BufferRTV writes; Direct3D 11 does not allow it to be
            ' bound as a render target while it is read here, so rendering into it must be
            ' finished first.
            .PixelShader.SetShaderResource(_SRV, 0)   'Texture from render-to-target
        End With
    End Sub

    ' The Draw() call throws the target rectangle in the front buffer ...
    Public Sub Draw()
        If _VertexBuffer Is Nothing Then
            _LastError = EngineResult.InvalidVertexOrIndexBuffer
            Console.WriteLine("ChildViewTarget.Draw: Invalid vertex buffer.")
            Return
        End If
        ' With the triangle-strip topology set in Apply, the four vertices form triangles (0,1,2)
        ' and (1,2,3), which cover the rectangle.
        _D3D11Context.Draw(4, 0)   'Appropriate shaders must be set up before calling this
    End Sub

    ' This allows resize and repositioning
    Public Sub OnResize(childOrigin As Point, parent As Viewport)
        Dim vHt As Single
        Dim vWd As Single

        vHt = 2.0F / parent.Height
        vWd = 2.0F / parent.Width
        If Not _VertexBuffer Is Nothing Then _VertexBuffer.Dispose()
        _VertexBuffer = Nothing
        _NdcTop = 1.0F - vHt * childOrigin.Y
        _NdcLeft = -1.0F + vWd * childOrigin.X
        _NdcHeight = vHt * _ViewPort.Height
        _NdcWidth = vWd * _ViewPort.Width
        CreateVertexBuffer()
    End Sub

#End Region

#Region " Private Methods "
    Private Function CreateTextureViews() As Boolean
        Dim textureDesc As Texture2DDescription
        textureDesc = New Texture2DDescription()
        With textureDesc
            .ArraySize = 1
            ' Both flags let one texture receive rendering and later be sampled by the pixel
            ' shader.
            .BindFlags = BindFlags.RenderTarget Or BindFlags.ShaderResource
            .CpuAccessFlags = CpuAccessFlags.None
            .Format = Format.R8G8B8A8_UNorm
            .Height = _ViewPort.Height
            .Width = _ViewPort.Width
            .MipLevels = 1
            .OptionFlags = ResourceOptionFlags.None
            .SampleDescription = New SampleDescription(1, 0)
            .Usage = ResourceUsage.Default
        End With
        Dim targetTex As Texture2D = Nothing
        Try
            targetTex = New Texture2D(_D3D11Device, textureDesc)
            _RTV = New RenderTargetView(_D3D11Device, targetTex)
            _SRV = New ShaderResourceView(_D3D11Device, targetTex)
            Return True
        Catch ex As Exception
            _LastError = EngineResult.RenderTargetViewCreationFailed
            Console.WriteLine("ChildViewTarget.CreateTextureViews: Error: " + ex.ToString)
            Return False
        Finally
            ' The views hold their own reference to the texture, so releasing this local handle
            ' does not free the texture the views use.
            If Not targetTex Is Nothing Then targetTex.Dispose()
        End Try
    End Function

    Private Function CreateVertexBuffer() As Boolean
        Dim vertexCount As Integer = 4
        Dim bufferSize As Long = vertexCount * CustomVertex.StrideSize(VertexLayout.PositionTextured)

        Dim bufferDesc As BufferDescription
        bufferDesc = New BufferDescription()
        With bufferDesc
            .Usage = ResourceUsage.Default
            .SizeInBytes = bufferSize
            .BindFlags = BindFlags.VertexBuffer
            .CpuAccessFlags = CpuAccessFlags.None
            .OptionFlags = ResourceOptionFlags.None
        End With

        Dim vData As DataStream = Nothing
        Try
            vData = New DataStream(bufferSize, True, True)
            vData.Position = 0

            ' Vertices go top-left, top-right, bottom-left, bottom-right for the strip; texture v
            ' grows downward while NDC y grows upward, so texture row 0 lands at the top.
            Dim v As CustomVertex.PositionTextured  'Target rectangle...
            v.Position = New Vector3(_NdcLeft, _NdcTop, 0.0F)
            v.TexCoord = New Vector2(0.0F, 0.0F)
            vData.Write(v)
            v.Position = New Vector3(_NdcLeft + _NdcWidth, _NdcTop, 0.0F)
            v.TexCoord = New Vector2(1.0F, 0.0F)
            vData.Write(v)
            v.Position = New Vector3(_NdcLeft, _NdcTop - _NdcHeight, 0.0F)
            v.TexCoord = New Vector2(0.0F, 1.0F)
            vData.Write(v)
            v.Position = New Vector3(_NdcLeft + _NdcWidth, _NdcTop - _NdcHeight, 0.0F)
            v.TexCoord = New Vector2(1.0F, 1.0F)
            vData.Write(v)
            ' The stream is rewound so the buffer is filled from its first byte.
            vData.Position = 0

            _VertexBuffer = New Buffer(_D3D11Device, vData, bufferDesc)
            vData.Close()

            Return True
        Catch ex As Exception
            _LastError = EngineResult.VertexBufferCreationFailed
            Debug.Print("ChildViewTarget.CreateVertexBuffer: Error: " + ex.ToString)
            Return False
        Finally
            If Not vData Is Nothing Then vData.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Releases the vertex buffer and both views only on an explicit dispose.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If Not _VertexBuffer Is Nothing Then _VertexBuffer.Dispose()
                If Not _SRV Is Nothing Then _SRV.Dispose()
                If Not _RTV Is Nothing Then _RTV.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
