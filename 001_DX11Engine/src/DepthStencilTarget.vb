' Owns a Direct3D 11 depth-stencil view over a 2D texture and rebuilds it when the render area
' changes size. The stored texture description drives both the first creation and every rebuild:
' Resize changes only its width and height and goes through the same CreateDepthStencil path.
' Clear resets depth and stencil on a given context or the stored one. DefaultDescription supplies
' a ready description for the constructor. Errors set LastError and print to the console rather
' than throwing.
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI

Public Class DepthStencilTarget
    Inherits IsDisposable
    Private _D3D11Device As SlimDX.Direct3D11.Device
    ''' <summary>
    ''' Set to the immediate context at construction and replaced by each Clear(context) call; the
    ''' parameterless Clear uses whichever context was stored last.
    ''' </summary>
    Private _D3D11Context As DeviceContext
    ''' <summary>
    ''' Kept between calls so a resize keeps the format, sampling and bind flags and changes only
    ''' the size.
    ''' </summary>
    Private _T2DDescription As Texture2DDescription
    Private _DepthStencilView As DepthStencilView
    Private _LastError As EngineResultType.EngineResult


    Public ReadOnly Property BufferDSV As DepthStencilView
        Get
            Return _DepthStencilView
        End Get
    End Property


    Public ReadOnly Property Height As Integer
        Get
            Return _T2DDescription.Height
        End Get
    End Property

    Public ReadOnly Property Width As Integer
        Get
            Return _T2DDescription.Width
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

    Public Sub New(ByVal dX11Device As DX11Device, ByVal description As Texture2DDescription)
        _LastError = EngineResultType.EngineResult.OK

        If dX11Device Is Nothing OrElse dX11Device.D3D11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("DepthStencilTarget.New: Invalid device.")
            Exit Sub
        Else
            _D3D11Device = dX11Device.D3D11Device
            _D3D11Context = _D3D11Device.ImmediateContext
            _T2DDescription = description
        End If

        If Not CreateDepthStencil() Then
            Exit Sub
        End If
    End Sub

    Public Sub Clear(ByVal context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("DepthStencilTarget.Clear: Invalid context.")
            Exit Sub
        Else
            _D3D11Context = context
            ' Depth is cleared to 1.0, the far end of the default depth range, and stencil to 0.
            _D3D11Context.ClearDepthStencilView(_DepthStencilView, DepthStencilClearFlags.Depth Or DepthStencilClearFlags.Stencil, 1.0F, CByte(0))
        End If
    End Sub

    Public Sub Clear()
        ' Requires a successful construction, because it uses the stored context and view
        ' directly.
        _D3D11Context.ClearDepthStencilView(_DepthStencilView, DepthStencilClearFlags.Depth Or DepthStencilClearFlags.Stencil, 1.0F, CByte(0))
    End Sub

    Public Sub OnResize(ByVal viewport As Viewport)
        ' CInt rounds the Single sizes to the nearest integer with ties to even, so 800.5 becomes
        ' 800 and 801.5 becomes 802.
        Resize(CInt(viewport.Width), CInt(viewport.Height))
    End Sub

    Public Sub OnResize(ByVal width As Integer, ByVal height As Integer)
        Resize(width, height)
    End Sub

    Private Sub Resize(ByVal width As Integer, ByVal height As Integer)
        ' The old view is released before a new one is made, so if creation fails BufferDSV
        ' returns Nothing rather than a disposed view.
        ReleaseComObjects()

        _T2DDescription.Width = width
        _T2DDescription.Height = height

        If Not CreateDepthStencil() Then
            ' Replaces the DepthTargetCreationFailed code that CreateDepthStencil has just set.
            _LastError = EngineResultType.EngineResult.DepthTargetResizeFailed
        End If
    End Sub

    Private Function CreateDepthStencil() As Boolean
        'At first create depth-stencil view.
        'Depth-stencil view description.
        Dim dSVDsc As New DepthStencilViewDescription()
        dSVDsc.ArraySize = 1
        ' The view reuses the texture format; for DefaultDescription that is D24_UNorm_S8_UInt, 24
        ' bits of normalized depth and 8 bits of stencil.
        dSVDsc.Format = _T2DDescription.Format
        dSVDsc.Dimension = DepthStencilViewDimension.Texture2D
        dSVDsc.MipSlice = 0
        dSVDsc.Flags = DepthStencilViewFlags.None
        dSVDsc.FirstArraySlice = 0

        Dim depthBuffer As Texture2D = Nothing
        Try
            'Depth-stencil buffer.
            depthBuffer = New Texture2D(_D3D11Device, _T2DDescription)
            ' The view holds its own reference to the texture, so releasing the local texture in
            ' Finally on every path leaves the view usable.
            _DepthStencilView = New DepthStencilView(_D3D11Device, depthBuffer, dSVDsc)
            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.DepthTargetCreationFailed
            Console.WriteLine("DepthStencilTarget.CreateDepthStencil: Error: " & ex.ToString)
            Return False
        Finally
            If depthBuffer IsNot Nothing Then depthBuffer.Dispose()
        End Try
    End Function

    Private Sub ReleaseComObjects()
        If _DepthStencilView IsNot Nothing Then
            _DepthStencilView.Dispose()
            ' Set to Nothing so a later Dispose or resize does not dispose the same view twice.
            _DepthStencilView = Nothing
        End If
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If _DepthStencilView IsNot Nothing Then _DepthStencilView.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    Public Shared Function DefaultDescription(ByVal width As Integer, ByVal height As Integer) As Texture2DDescription
        ' One mip level, one sample at quality 0, and no CPU access; a render target bound
        ' together with this depth buffer needs the same sample count.
        Dim t2DDescription = New Texture2DDescription() With {
                                                             .ArraySize = 1,
                                                             .BindFlags = BindFlags.DepthStencil,
                                                             .CpuAccessFlags = CpuAccessFlags.None,
                                                             .Format = Format.D24_UNorm_S8_UInt,
                                                             .Height = height,
                                                             .MipLevels = 1,
                                                             .OptionFlags = ResourceOptionFlags.None,
                                                             .SampleDescription = New SampleDescription(1, 0),
                                                             .Usage = ResourceUsage.Default,
                                                             .Width = width
                                                         }

        Return t2DDescription
    End Function

    ''' <summary>
    ''' Matches the width/height overload, except that the viewport size is converted with CInt,
    ''' which rounds with ties to even.
    ''' </summary>
    Public Shared Function DefaultDescription(ByVal viewport As Viewport) As Texture2DDescription
        Dim t2DDescription = New Texture2DDescription() With {
                                                             .ArraySize = 1,
                                                             .BindFlags = BindFlags.DepthStencil,
                                                             .CpuAccessFlags = CpuAccessFlags.None,
                                                             .Format = Format.D24_UNorm_S8_UInt,
                                                             .Height = CInt(viewport.Height),
                                                             .MipLevels = 1,
                                                             .OptionFlags = ResourceOptionFlags.None,
                                                             .SampleDescription = New SampleDescription(1, 0),
                                                             .Usage = ResourceUsage.Default,
                                                             .Width = CInt(viewport.Width)
                                                         }

        Return t2DDescription
    End Function

End Class
