' Wraps a depth buffer for the Direct3D 11 pipeline: a Texture2D is built from a stored
' description, a depth-stencil view is created over it, and only the view is kept. The constructor
' takes the device and its immediate context, stores the description and builds the target; Resize
' releases the view, rewrites width and height and builds it again. Clear writes depth on the
' stored context or on one passed in, which then replaces the stored one. Failures are recorded in
' LastError and written to the console instead of being thrown.
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI

Public Class DepthTarget
    Inherits IsDisposable

    'Member variables.
    Dim _D3D11Device As SlimDX.Direct3D11.Device 'Direct3D 11 device.
    Dim _D3D11Context As DeviceContext 'Direct3D 11 device context.
    Dim _T2DDescription As Texture2DDescription 'Texture2D description.
    Dim _DepthStencilView As DepthStencilView 'Depth/stencil view.

    ''' <summary>
    ''' Set only on failure paths; nothing here resets it to OK, so it reports the latest failure
    ''' since construction.
    ''' </summary>
    Dim _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

    Public ReadOnly Property BufferDSV As DepthStencilView
        Get
            Return _DepthStencilView
        End Get
    End Property

    Public ReadOnly Property Height As Integer
        Get
            ' Width and Height come from the stored description, which Resize updates before
            ' rebuilding, so they show the requested size even when rebuilding failed.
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

    ''' <summary>
    ''' A null device leaves every field unset; in that case LastError is InvalidDevice.
    ''' </summary>
    Public Sub New(dX11Device As DX11Device, description As Texture2DDescription)
        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("DepthTarget.New: Invalid device.")
            Exit Sub
        End If

        _D3D11Device = dX11Device.D3D11Device
        _D3D11Context = _D3D11Device.ImmediateContext
        _T2DDescription = description

        If CreateDepthTarget() = False Then Exit Sub
    End Sub

    Public Sub Clear(context As DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("DepthTarget.Clear: Invalid context.")
            Exit Sub
        End If

        ' Storing the passed context means later calls to the parameterless Clear also go to this
        ' context.
        _D3D11Context = context
        ' Depth is reset to 1, the far end of the default 0 to 1 depth range; only the Depth flag
        ' is passed, so the stencil value 0 is not written.
        _D3D11Context.ClearDepthStencilView(_DepthStencilView, DepthStencilClearFlags.Depth, 1, 0)
    End Sub

    Public Sub Clear()
        _D3D11Context.ClearDepthStencilView(_DepthStencilView, DepthStencilClearFlags.Depth, 1, 0)
    End Sub

    Public Sub OnResize(viewport As Viewport)
        ' CInt rounds the Single viewport size to the nearest integer, with halves going to the
        ' even value, so 799.5 becomes 800 and 800.5 also becomes 800.
        Resize(CInt(viewport.Width), CInt(viewport.Height))
    End Sub

    Public Sub OnResize(width As Integer, height As Integer)
        Resize(width, height)
    End Sub

    ''' <summary>
    ''' The old view is disposed before the description changes, so a failed rebuild leaves no view
    ''' and sets DepthTargetResizeFailed.
    ''' </summary>
    Private Sub Resize(targetWidth As Integer, targetHeight As Integer)
        'Release COM objects.
        ReleaseComObjects()

        'Change size in Texture2D description.
        _T2DDescription.Width = targetWidth
        _T2DDescription.Height = targetHeight

        'Re-create depth target at the new size.
        If CreateDepthTarget() = False Then _LastError = EngineResultType.EngineResult.DepthTargetResizeFailed
    End Sub

    Private Function CreateDepthTarget() As Boolean
        'Depth/stencil view description.
        Dim dsvDescription As New DepthStencilViewDescription
        dsvDescription.ArraySize = 1
        ' The view reuses the texture's format, so the description must hold a depth format such
        ' as D32_Float from DefaultDescription.
        dsvDescription.Format = _T2DDescription.Format
        dsvDescription.Dimension = DepthStencilViewDimension.Texture2D
        dsvDescription.MipSlice = 0
        dsvDescription.Flags = DepthStencilViewFlags.None
        dsvDescription.FirstArraySlice = 0

        ' Declared outside the Try so that Finally can dispose it on both the success path and the
        ' failure path.
        Dim depthStencil As Texture2D = Nothing

        Try
            'Create depth/stencil buffer and associated depth/stencil view.
            depthStencil = New Texture2D(_D3D11Device, _T2DDescription)
            _DepthStencilView = New DepthStencilView(_D3D11Device, depthStencil, dsvDescription)

            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.DepthTargetCreationFailed
            Console.WriteLine("DepthTarget.CreateDepthTarget: Error: " & ex.ToString())
            Return False
        Finally
            ' The view holds its own reference to the texture, so dropping this local reference
            ' does not destroy the depth buffer.
            If depthStencil IsNot Nothing Then depthStencil.Dispose()
        End Try
    End Function

    Private Sub ReleaseComObjects()
        'Release COM objects.
        If _DepthStencilView IsNot Nothing Then _DepthStencilView.Dispose()
        _DepthStencilView = Nothing
    End Sub

    ''' <summary>
    ''' Only the view is released here; no texture field exists to release.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.Disposed Then
            If disposing Then
                'Release managed resources.
                If _DepthStencilView IsNot Nothing Then _DepthStencilView.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Factory method for generating a default Texture2D description.
    Public Shared Function DefaultDescription(width As Integer, height As Integer) As Texture2DDescription
        ' Builds a single-texture, single-mip, GPU-only depth buffer with a 32-bit float depth
        ' format.
        Dim description As New Texture2DDescription

        description.ArraySize = 1 'Number of textures in texture array.
        description.BindFlags = BindFlags.DepthStencil 'Flags for binding to pipeline stages.
        description.CpuAccessFlags = CpuAccessFlags.None 'CPU access flags.
        description.Format = Format.D32_Float 'Texture format.
        description.Height = height 'Texture height.
        description.MipLevels = 1 'Number of mipmap levels.
        description.OptionFlags = ResourceOptionFlags.None 'Miscellaneous resource flags.
        ' One sample at quality 0, so no multisampling; a render target used together with this
        ' buffer needs the same sample count.
        description.SampleDescription = New SampleDescription(1, 0) 'Number of multisamples per pixel.
        description.Usage = ResourceUsage.Default 'Values that describe how the subresource will be used.
        description.Width = width 'Texture width.

        Return description
    End Function

    'Factory method for generating a default Texture2D description. (Argument: Viewport, for applying its size to texture.)
    Public Shared Function DefaultDescription(viewport As Viewport) As Texture2DDescription
        Dim description As New Texture2DDescription

        description.ArraySize = 1
        description.BindFlags = BindFlags.DepthStencil
        description.CpuAccessFlags = CpuAccessFlags.None
        description.Format = Format.D32_Float
        ' CInt rounds each viewport dimension just as OnResize does, so both paths produce the
        ' same size.
        description.Height = CInt(viewport.Height)
        description.MipLevels = 1
        description.OptionFlags = ResourceOptionFlags.None
        description.SampleDescription = New SampleDescription(1, 0)
        description.Usage = ResourceUsage.Default
        description.Width = CInt(viewport.Width)

        Return description
    End Function
End Class
