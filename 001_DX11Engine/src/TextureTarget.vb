' Creates an offscreen 2D texture that can be both rendered into and sampled, with a render target
' view, a shader resource view over it and a viewport of the same size. The constructor and Resize
' both go through CreateTextureViews, which builds the views from the stored description. Resize
' releases the old views first and changes only width and height, so the format and flags of the
' original description are kept. Failures never throw out of these paths: they are written to
' LastError and the console, so callers must check LastError after construction or resizing.
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI

Public Class TextureTarget
    Inherits IsDisposable

    'Device component
    Private _D3D11Device As SlimDX.Direct3D11.Device
    Private _D3D11Context As DeviceContext

    'The RenderTarget Properties
    Private _T2DDescription As Texture2DDescription

    'The render target and shader resource views
    Private _RTV As RenderTargetView
    Private _SRV As ShaderResourceView

    'The ViewPort
    Private _ViewPort As Viewport

    ''' <summary>
    ''' Starts as OK and is only ever overwritten by a failure code, so a failure stays visible
    ''' after later successful calls.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK
    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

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

    ''' <summary>
    ''' Both sizes are read from the viewport, so they are 0 after a failed resize, which replaces
    ''' it with an empty Viewport, and also when construction failed before the viewport was set.
    ''' </summary>
    Public ReadOnly Property Height As Integer
        Get
            Return CInt(_ViewPort.Height)
        End Get
    End Property
    Public ReadOnly Property Width As Integer
        Get
            Return CInt(_ViewPort.Width)
        End Get
    End Property


    ''' <summary>
    ''' Keeps the device's immediate context as the default for Clear(clearColor). If view creation
    ''' fails the viewport stays unset and LastError already holds RenderTargetCreationFailed.
    ''' </summary>
    Public Sub New(ByVal dX11Device As DX11Device, ByVal description As Texture2DDescription)
        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("TextureTarget.New: Invalid device.")
        Else
            _D3D11Device = dX11Device.D3D11Device
            _D3D11Context = _D3D11Device.ImmediateContext
            _T2DDescription = description

            If CreateTextureViews() = False Then
                Exit Sub
            End If

            'View Port
            _ViewPort = New Viewport(0.0F, 0.0F, _T2DDescription.Width, _T2DDescription.Height, 0.0F, 1.0F)

        End If

    End Sub


    ''' <summary>
    ''' The given context replaces the stored one, so later calls to Clear(clearColor) also go to
    ''' it.
    ''' </summary>
    Public Sub Clear(ByVal context As DeviceContext, ByVal clearColor As Color4)
        If context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("TextureTarget.Clear: Invalid context.")
        Else
            _D3D11Context = context
            _D3D11Context.ClearRenderTargetView(_RTV, clearColor)
        End If
    End Sub

    Public Sub Clear(ByVal clearColor As Color4)
        _D3D11Context.ClearRenderTargetView(_RTV, clearColor)
    End Sub

    ''' <summary>
    ''' CInt rounds a .5 size to the nearest even number, e.g. 800.5 becomes 800 and 801.5 becomes
    ''' 802.
    ''' </summary>
    Public Sub OnResize(ByVal viewport As Viewport)
        Resize(CInt(viewport.Width), CInt(viewport.Height))
    End Sub

    Public Sub OnResize(ByVal width As Integer, ByVal height As Integer)
        Resize(width, height)
    End Sub


    ''' <summary>
    ''' The local texture is disposed in Finally on success and failure alike; on success the two
    ''' views keep the underlying resource alive, which is why no Texture2D field is kept.
    ''' </summary>
    Private Function CreateTextureViews() As Boolean
        Dim texture As Texture2D = Nothing
        Try
            texture = New Texture2D(_D3D11Device, _T2DDescription)
            _RTV = New RenderTargetView(_D3D11Device, texture)
            _SRV = New ShaderResourceView(_D3D11Device, texture)
            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.RenderTargetCreationFailed
            Console.WriteLine("TextureTarget.CreateTextureViews: Error: " & ex.ToString())
            Return False
        Finally
            If texture IsNot Nothing Then
                texture.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Views are set to Nothing after disposal so a repeated call, or Dispose later, skips them.
    ''' </summary>
    Private Sub ReleaseComObjects()
        If _SRV IsNot Nothing Then
            _SRV.Dispose()
            _SRV = Nothing
        End If
        If _RTV IsNot Nothing Then
            _RTV.Dispose()
            _RTV = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Example: OnResize(1280, 720) sets the description to 1280x720 and, on success, the viewport
    ''' to (0, 0, 1280, 720) with depth 0 to 1. On failure the RenderTargetCreationFailed code is
    ''' overwritten with RenderTargetResizeFailed and the viewport becomes empty.
    ''' </summary>
    Private Sub Resize(ByVal targetWidth As Integer, ByVal targetHeight As Integer)

        'Apply the new window's size.
        ReleaseComObjects()

        _T2DDescription.Width = targetWidth
        _T2DDescription.Height = targetHeight
        If CreateTextureViews() = False Then
            _LastError = EngineResultType.EngineResult.RenderTargetResizeFailed
            _ViewPort = New Viewport()
            Exit Sub
        End If

        'View Port
        _ViewPort = New Viewport(0.0F, 0.0F, targetWidth, targetHeight, 0.0F, 1.0F)

    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Only managed disposal releases the views; the disposed flag and the rest of the cleanup
    ''' belong to the base class.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If _SRV IsNot Nothing Then
                    _SRV.Dispose()
                End If
                If _RTV IsNot Nothing Then
                    _RTV.Dispose()
                End If
            End If
        End If

        ' Call the base class implementation.
        MyBase.Dispose(disposing)
    End Sub
#End Region

    ''' <summary>
    ''' Describes one mip level, one array slice and no multisampling in four 16-bit float channels,
    ''' bound as render target and shader resource so the texture can be drawn into and then
    ''' sampled.
    ''' </summary>
    Public Shared Function DefaultDescription(ByVal width As Integer, ByVal height As Integer) As Texture2DDescription
        Dim desc As New Texture2DDescription()
        desc.ArraySize = 1
        desc.BindFlags = SlimDX.Direct3D11.BindFlags.RenderTarget Or SlimDX.Direct3D11.BindFlags.ShaderResource
        desc.CpuAccessFlags = CpuAccessFlags.None
        desc.Format = SlimDX.DXGI.Format.R16G16B16A16_Float
        desc.Height = height
        desc.MipLevels = 1
        desc.OptionFlags = ResourceOptionFlags.None
        desc.SampleDescription = New SampleDescription(1, 0)
        desc.Usage = ResourceUsage.Default
        desc.Width = width

        Return desc
    End Function

    ''' <summary>
    ''' Get a default texture description for a offscreen RenderTarget.
    ''' </summary>
    ''' <param name="viewport">The Viewport reference</param>
    ''' <returns>The default Texture2DDescription for a default offscreen RenderTarget</returns>
    ''' <remarks></remarks>
    Public Shared Function DefaultDescription(ByVal viewport As Viewport) As Texture2DDescription
        ' CInt applies the same rounding as OnResize, so a 1023.5-wide viewport gives a 1024-wide
        ' texture.
        Dim desc As New Texture2DDescription()
        desc.ArraySize = 1
        desc.BindFlags = SlimDX.Direct3D11.BindFlags.RenderTarget Or SlimDX.Direct3D11.BindFlags.ShaderResource
        desc.CpuAccessFlags = CpuAccessFlags.None
        desc.Format = SlimDX.DXGI.Format.R16G16B16A16_Float
        desc.Height = CInt(viewport.Height)
        desc.MipLevels = 1
        desc.OptionFlags = ResourceOptionFlags.None
        desc.SampleDescription = New SampleDescription(1, 0)
        desc.Usage = ResourceUsage.Default
        desc.Width = CInt(viewport.Width)

        Return desc
    End Function


End Class
