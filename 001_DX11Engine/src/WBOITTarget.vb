' Holds the off-screen targets and blend states for weighted blended order-independent
' transparency. Construction creates a four-channel half-float texture for summed weighted colors
' and a one-channel half-float texture for an opacity product, then builds the accumulate and
' resolve blend states. Each texture has a render-target view for writing and a shader-resource
' view for reading. AccumulateBS adds into the color target and multiplies the opacity target, so
' both must start from the values Clear writes. OnResize rebuilds only the views at the new size
' and keeps the blend states.
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI
Imports Device = SlimDX.Direct3D11.Device

Public Class WBOITTarget
    Inherits IsDisposable
#Region "WBOITTarget Construction"
    ''' <summary>
    ''' Each creation step returns early on failure, so the later objects stay Nothing and LastError
    ''' names the failed step. For example, a width or height of 0 makes texture creation fail,
    ''' which leaves RenderTargetCreationFailed and no opacity views or blend states.
    ''' </summary>
    Public Sub New(dX11Device As DX11Device, targetWidth As Integer, targetHeight As Integer)
        If dX11Device Is Nothing Then
            _LastError = EngineResult.InvalidDevice
            Console.WriteLine("WBOITTarget.New: Invalid device.")
            Return
        End If

        _D3D11Device = dX11Device.D3D11Device
        ' The immediate context is what the parameterless Clear uses until Clear(context) replaces
        ' it.
        _D3D11Context = _D3D11Device.ImmediateContext

        ' Create views for weighted colors
        If Not CreateColorViews(targetWidth, targetHeight) Then
            Return
        End If
        ' Create views for opacities
        If Not CreateOpacityViews(targetWidth, targetHeight) Then
            Return
        End If

        ' Create blend states
        If Not CreateBlendStates() Then
            Return
        End If
    End Sub
#End Region
#Region "WBOITTarget Disposal"
    ''' <summary>
    ''' Each object is checked for Nothing because a failed constructor or resize may have stopped
    ''' before creating it.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposed Then
            If disposing Then
                ' Release all the references on com objects held on
                If _ResolveBS IsNot Nothing Then
                    _ResolveBS.Dispose()
                End If
                If _AccumulateBS IsNot Nothing Then
                    _AccumulateBS.Dispose()
                End If
                ' The resource views
                If _OpacitySRV IsNot Nothing Then
                    _OpacitySRV.Dispose()
                End If
                If _OpacityRTV IsNot Nothing Then
                    _OpacityRTV.Dispose()
                End If
                If _WeightedColorSRV IsNot Nothing Then
                    _WeightedColorSRV.Dispose()
                End If
                If _WeightedColorRTV IsNot Nothing Then
                    _WeightedColorRTV.Dispose()
                End If
            End If
        End If

        ' Add class finalizer if unmanaged resources are added.
        MyBase.Dispose(disposing)
    End Sub
#End Region
#Region "WBOITTarget Implementation"
    ''' <summary>
    ''' Stores the given context, so later parameterless Clear calls use it too.
    ''' </summary>
    Public Sub Clear(context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResult.InvalidContext
            Console.WriteLine("WBOITTarget.Clear: Invalid context.")
            Return
        End If
        _D3D11Context = context
        ' Color starts at 0 because AccumulateBS adds into it. Opacity starts at 1 because
        ' AccumulateBS multiplies it by one minus each source value; starting at 0 would keep it
        ' at 0.
        _D3D11Context.ClearRenderTargetView(_WeightedColorRTV, New Color4(0.0F, 0.0F, 0.0F, 0.0F))
        _D3D11Context.ClearRenderTargetView(_OpacityRTV, New Color4(1.0F, 1.0F, 1.0F, 1.0F))
    End Sub
    Public Sub Clear()
        _D3D11Context.ClearRenderTargetView(_WeightedColorRTV, New Color4(0.0F, 0.0F, 0.0F, 0.0F))
        _D3D11Context.ClearRenderTargetView(_OpacityRTV, New Color4(1.0F, 1.0F, 1.0F, 1.0F))
    End Sub

    ''' <summary>
    ''' CInt rounds the Single size to the nearest integer and sends halves to the even neighbour:
    ''' 800.5 becomes 800 and 801.5 becomes 802.
    ''' </summary>
    Public Sub OnResize(viewport As Viewport)
        Resize(CInt(viewport.Width), CInt(viewport.Height))
    End Sub
    Public Sub OnResize(width As Integer, height As Integer)
        Resize(width, height)
    End Sub

#Region "Support"
    ''' <summary>
    ''' One description is built, used, then changed and used again. On any exception the method
    ''' returns False, and the state being created at that moment stays Nothing.
    ''' </summary>
    Private Function CreateBlendStates() As Boolean
        ' These blend states have been determined experimentally
        ' The given formula would require single blending on independent targets,
        ' which is not allowed by D3D (except D3D11, but only for SM5)

        ' Accumulation blend state
        Dim rtbDesc As New BlendStateDescription
        Try
            ' Disable Alpha to coverage
            rtbDesc.AlphaToCoverageEnable = False
            ' Specify independent blend
            rtbDesc.IndependentBlendEnable = True
            ' First blend target (see blend formula)
            With rtbDesc.RenderTargets(0)
                .BlendEnable = True
                .BlendOperation = BlendOperation.Add
                .BlendOperationAlpha = BlendOperation.Add
                .SourceBlend = BlendOption.One
                .SourceBlendAlpha = BlendOption.One
                .DestinationBlend = BlendOption.One
                .DestinationBlendAlpha = BlendOption.One
                .RenderTargetWriteMask = ColorWriteMaskFlags.All
            End With
            ' Second blend target (see blend formula)
            With rtbDesc.RenderTargets(1)
                .BlendEnable = True
                .BlendOperation = BlendOperation.Add
                .BlendOperationAlpha = BlendOperation.Add
                .SourceBlend = BlendOption.Zero
                .SourceBlendAlpha = BlendOption.Zero
                .DestinationBlend = BlendOption.InverseSourceColor
                .DestinationBlendAlpha = BlendOption.InverseSourceAlpha
                .RenderTargetWriteMask = ColorWriteMaskFlags.All
            End With
            ' Create accumulate blend state
            _AccumulateBS = BlendState.FromDescription(_D3D11Device, rtbDesc)

            ' Resolve blend state
            ' Disable Alpha to coverage
            rtbDesc.AlphaToCoverageEnable = False
            ' Do not specify independent blend
            rtbDesc.IndependentBlendEnable = False
            ' First blend target (see blend formula)
            With rtbDesc.RenderTargets(0)
                ' Color becomes src * (1 - srcAlpha) + dst * srcAlpha: with source alpha 0.4, the
                ' result is 0.6 times the source plus 0.4 times the destination.
                .BlendEnable = True
                .BlendOperation = BlendOperation.Add
                .BlendOperationAlpha = BlendOperation.Add
                .SourceBlend = BlendOption.InverseSourceAlpha
                .SourceBlendAlpha = BlendOption.InverseSourceAlpha
                .DestinationBlend = BlendOption.SourceAlpha
                .DestinationBlendAlpha = BlendOption.DestinationAlpha
                ' Alpha is left out of the write mask, so this state never changes the destination
                ' alpha.
                .RenderTargetWriteMask = ColorWriteMaskFlags.Red Or ColorWriteMaskFlags.Green Or ColorWriteMaskFlags.Blue
            End With
            ' Create resolve blend state
            _ResolveBS = BlendState.FromDescription(_D3D11Device, rtbDesc)
            Return True
        Catch ex As Exception
            _LastError = EngineResult.BlendStateCreationFailed
            Console.WriteLine("WBOITTarget.CreateBlendStates: Error: " + ex.ToString())
            Return False
        End Try
    End Function

    Private Function CreateColorViews(targetWidth As Integer, targetHeight As Integer) As Boolean
        ' Create views for weighted colors
        Dim rtDesc = New Texture2DDescription()
        ' Common settings
        rtDesc.ArraySize = 1
        ' Both bind flags let the same texture be written through the RTV and read through the
        ' SRV.
        rtDesc.BindFlags = BindFlags.RenderTarget Or BindFlags.ShaderResource
        rtDesc.CpuAccessFlags = CpuAccessFlags.None
        ' Sixteen-bit float channels hold additive sums above 1, which a normalized 8-bit format
        ' would clamp to 1.
        rtDesc.Format = Format.R16G16B16A16_Float
        rtDesc.Height = targetHeight
        rtDesc.MipLevels = 1
        rtDesc.OptionFlags = ResourceOptionFlags.None
        ' One sample per pixel; Direct3D requires render targets bound together to share a sample
        ' count.
        rtDesc.SampleDescription = New SampleDescription(1, 0)
        rtDesc.Usage = ResourceUsage.Default
        rtDesc.Width = targetWidth

        Dim rt As Texture2D = Nothing
        Try
            ' Create render target
            rt = New Texture2D(_D3D11Device, rtDesc)
            ' Color weight render target view
            _WeightedColorRTV = New RenderTargetView(_D3D11Device, rt)
            ' Color weight resource view
            _WeightedColorSRV = New ShaderResourceView(_D3D11Device, rt)
            Return True
        Catch ex As Exception
            _LastError = EngineResult.RenderTargetCreationFailed
            Console.WriteLine("WBOITTarget.CreateColorViews: Error: " + ex.ToString())
            Return False
        Finally
            ' Each view holds its own reference to the texture, so disposing rt releases only the
            ' local one; the texture lives until both views are released.
            If rt IsNot Nothing Then
                rt.Dispose()
            End If
        End Try
    End Function

    Private Function CreateOpacityViews(targetWidth As Integer, targetHeight As Integer) As Boolean
        ' Create views for opacities
        Dim rtDesc = New Texture2DDescription()
        ' Common settings
        rtDesc.ArraySize = 1
        rtDesc.BindFlags = BindFlags.RenderTarget Or BindFlags.ShaderResource
        rtDesc.CpuAccessFlags = CpuAccessFlags.None
        ' A single 16-bit float channel is enough for the one opacity product per pixel.
        rtDesc.Format = Format.R16_Float
        rtDesc.Height = targetHeight
        rtDesc.MipLevels = 1
        rtDesc.OptionFlags = ResourceOptionFlags.None
        rtDesc.SampleDescription = New SampleDescription(1, 0)
        rtDesc.Usage = ResourceUsage.Default
        rtDesc.Width = targetWidth

        Dim rt As Texture2D = Nothing
        Try
            ' Create render target
            rt = New Texture2D(_D3D11Device, rtDesc)
            ' Opacity render target view
            _OpacityRTV = New RenderTargetView(_D3D11Device, rt)
            ' Opacity resource view
            _OpacitySRV = New ShaderResourceView(_D3D11Device, rt)
            Return True
        Catch ex As Exception
            _LastError = EngineResult.RenderTargetCreationFailed
            Console.WriteLine("WBOITTarget.CreateOpacityViews: Error: " + ex.ToString())
            Return False
        Finally
            If rt IsNot Nothing Then
                rt.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Releases the four views and sets them to Nothing; the blend states stay, since they do not
    ''' depend on the target size.
    ''' </summary>
    Private Sub ReleaseComObjects()
        If _OpacitySRV IsNot Nothing Then
            _OpacitySRV.Dispose()
            _OpacitySRV = Nothing
        End If
        If _OpacityRTV IsNot Nothing Then
            _OpacityRTV.Dispose()
            _OpacityRTV = Nothing
        End If
        If _WeightedColorSRV IsNot Nothing Then
            _WeightedColorSRV.Dispose()
            _WeightedColorSRV = Nothing
        End If
        If _WeightedColorRTV IsNot Nothing Then
            _WeightedColorRTV.Dispose()
            _WeightedColorRTV = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The old views are gone even if re-creation fails. LastError then becomes
    ''' RenderTargetResizeFailed, replacing the creation code, and views not yet created stay
    ''' Nothing.
    ''' </summary>
    Private Sub Resize(targetWidth As Integer, targetHeight As Integer)
        ' The views must be released and re-created
        ReleaseComObjects()

        ' Recreate views
        ' Create views for weighted colors
        If Not CreateColorViews(targetWidth, targetHeight) Then
            _LastError = EngineResult.RenderTargetResizeFailed
            Return
        End If
        ' Create views for opacities
        If Not CreateOpacityViews(targetWidth, targetHeight) Then
            _LastError = EngineResult.RenderTargetResizeFailed
            Return
        End If
    End Sub
#End Region
#End Region
#Region "WBOITTarget Declarations"
    ''' <summary>
    ''' Kept so that Resize can create new textures and views on the same device.
    ''' </summary>
    Private _D3D11Device As Device
    Private _D3D11Context As DeviceContext

    Private _WeightedColorRTV As RenderTargetView
    Private _WeightedColorSRV As ShaderResourceView

    Private _OpacityRTV As RenderTargetView
    Private _OpacitySRV As ShaderResourceView

    Private _AccumulateBS As BlendState
    Private _ResolveBS As BlendState

    ''' <summary>
    ''' Holds the latest failure; nothing here sets it back to OK.
    ''' </summary>
    Private _LastError As EngineResult = EngineResult.OK
#End Region
#Region "WBOITTarget Property"
    ''' <summary>
    ''' These return objects that this instance still owns and disposes in Dispose. OnResize
    ''' releases and replaces the views, so a reference kept across a resize points to a released
    ''' view.
    ''' </summary>
    Public ReadOnly Property WeightedColorRTV As RenderTargetView
        Get
            Return _WeightedColorRTV
        End Get
    End Property
    Public ReadOnly Property WeightedColorSRV As ShaderResourceView
        Get
            Return _WeightedColorSRV
        End Get
    End Property

    Public ReadOnly Property OpacityRTV As RenderTargetView
        Get
            Return _OpacityRTV
        End Get
    End Property
    Public ReadOnly Property OpacitySRV As ShaderResourceView
        Get
            Return _OpacitySRV
        End Get
    End Property

    Public ReadOnly Property AccumulateBS As BlendState
        Get
            Return _AccumulateBS
        End Get
    End Property
    Public ReadOnly Property ResolveBS As BlendState
        Get
            Return _ResolveBS
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResult
        Get
            Return _LastError
        End Get
    End Property
#End Region
End Class
