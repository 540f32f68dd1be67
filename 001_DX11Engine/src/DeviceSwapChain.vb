' Creates and presents a DXGI swap chain for a window, using the factory and Direct3D 11 device
' taken from a DX11Device. The caller supplies a description, or uses DefaultDescription to get
' one for a windowed control. Errors are stored in LastError rather than thrown. DXGI resizes
' buffers only when no views on the back buffer remain, so a Direct3DTarget built on this swap
' chain must be disposed before OnResize and recreated afterwards. Dispose switches out of
' fullscreen before releasing the swap chain.
Imports System
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI

Public Class DeviceSwapChain
    Inherits IsDisposable

    Private _DXGIFactory1 As Factory1
    Private _D3D11Device As SlimDX.Direct3D11.Device
    Private _D3D11Context As DeviceContext
    Private _SwapChainDescription As SwapChainDescription
    Private _DXGISwapChain As SwapChain
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK


    Public ReadOnly Property DXGISwapChain() As SwapChain
        Get
            Return _DXGISwapChain
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

    Sub New(ByVal dX11Device As DX11Device, ByVal swapChainDesc As SwapChainDescription)
        ' With no device, construction stops with InvalidDevice and no swap chain is created.
        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("DeviceSwapChain.New: Invalid device.")
            Return
        End If

        ' The factory is reused from the device object, so the swap chain comes from the same
        ' factory that enumerated the device's adapter.
        _DXGIFactory1 = dX11Device.Factory1
        _D3D11Device = dX11Device.D3D11Device
        _SwapChainDescription = swapChainDesc

        If Not CreateSwapChain() Then
            Return
        End If
    End Sub

    Public Sub Present()
        ' A sync interval of 0 presents at once, without waiting for vertical blank.
        _DXGISwapChain.Present(0, PresentFlags.None)
    End Sub

    Public Function OnResize() As Boolean
        ' Passing 0 for buffer count, width and height keeps the current count and lets DXGI take
        ' the size from the window's client area. Format and flags are taken from the stored
        ' description.
        Try
            ' Resize the buffers
            _DXGISwapChain.ResizeBuffers(0, 0, 0, _SwapChainDescription.ModeDescription.Format, _SwapChainDescription.Flags)
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.SwapChainResizeFailed
            Console.WriteLine("DeviceSwapChain.Resize: Error: " & ex.ToString())
            Return False
        End Try

        Return True
    End Function

    Private Function CreateSwapChain() As Boolean
        Try
            ' Stops DXGI from switching this window to fullscreen on Alt+Enter. The association is
            ' set before the swap chain exists.
            _DXGIFactory1.SetWindowAssociation(_SwapChainDescription.OutputHandle, WindowAssociationFlags.IgnoreAltEnter)

            _DXGISwapChain = New SwapChain(_DXGIFactory1, _D3D11Device, _SwapChainDescription)
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.SwapChainCreationFailed
            Console.WriteLine("DeviceSwapChain.CreateSwapChain: Error: " & ex.ToString())
            Return False
        End Try

        Return True
    End Function

    '! \brief Implementation of the Dispose function.
    '!
    '!
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                ' release Unmanaged resources
                If Not _DXGISwapChain Is Nothing Then
                    Try
                        ' A swap chain must be windowed when it is released. Any exception from
                        ' the state check is swallowed so that Dispose still reaches the release
                        ' below.
                        If _DXGISwapChain.IsFullScreen Then
                            _DXGISwapChain.IsFullScreen = False
                        End If
                    Catch ex As Exception

                    End Try

                    _DXGISwapChain.Dispose()
                End If
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    '! \brief Creates a default description.
    '!
    '! \param ctrl Window handle
    '! \return SwapChainDescription Default SwapChainDescription for <B>ctrl</B>.
    '!
    Public Shared Function DefaultDescription(ByVal ctrl As System.Windows.Forms.Control) As SwapChainDescription
        Dim sCD As SwapChainDescription = New SwapChainDescription
        Dim sDes As ModeDescription = New ModeDescription
        Dim sSD As SampleDescription = New SampleDescription

        sDes.Format = Format.R8G8B8A8_UNorm
        ' A rational of 60/1 asks for 60 Hz.
        sDes.RefreshRate = New SlimDX.Rational(60, 1)
        sDes.Scaling = DisplayModeScaling.Unspecified
        sDes.ScanlineOrdering = DisplayModeScanlineOrdering.Unspecified
        ' The buffers match the control's current client area, so an 800x600 client gives an
        ' 800x600 back buffer.
        sDes.Width = ctrl.ClientSize.Width
        sDes.Height = ctrl.ClientSize.Height

        ' One sample at quality 0 means no multisampling.
        sSD.Count = 1
        sSD.Quality = 0

        sCD.ModeDescription = sDes
        sCD.SampleDescription = sSD
        ' A single buffer with the Discard swap effect in windowed mode. RenderTargetOutput below
        ' lets this buffer be bound as a render target.
        sCD.BufferCount = 1
        sCD.Flags = SwapChainFlags.None
        sCD.IsWindowed = True
        sCD.OutputHandle = ctrl.Handle
        sCD.SwapEffect = SwapEffect.Discard
        sCD.Usage = SlimDX.DXGI.Usage.RenderTargetOutput

        Return sCD
    End Function


End Class
