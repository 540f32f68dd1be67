' Wraps a render target view on back buffer 0 of a swap chain, together with a viewport that
' matches the client size, and clears that view. The device comes from a DX11Device, and its
' immediate context is stored for the one-argument Clear. The view holds its own reference to the
' back buffer, so the texture obtained while creating it is released at once. The view must be
' disposed before the swap chain's buffers are resized.
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI

Public Class Direct3DTarget
    Inherits IsDisposable

    Private _D3D11Device As SlimDX.Direct3D11.Device
    Private _D3D11Context As DeviceContext
    Private _D3D11RenderTarget As RenderTargetView
    Private _D3D11ViewPort As Viewport
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

    Public ReadOnly Property D3D11RenderTarget() As RenderTargetView
        Get
            Return _D3D11RenderTarget
        End Get
    End Property

    Public ReadOnly Property D3D11ViewPort() As Viewport
        Get
            Return _D3D11ViewPort
        End Get
    End Property

    ''' <summary>
    ''' The viewport was built from integer client sizes, so Height and Width return those same
    ''' integers, for example 600 and 800.
    ''' </summary>
    Public ReadOnly Property Height() As Integer
        Get
            Return CInt(_D3D11ViewPort.Height)
        End Get
    End Property

    Public ReadOnly Property Width() As Integer
        Get
            Return CInt(_D3D11ViewPort.Width)
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property


    Sub New(ByVal dX11Device As DX11Device, ByVal dXGISwapChain As SwapChain, ByVal clientWidth As Integer, ByVal clientHeight As Integer)
        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("Direct3DTarget.New: Invalid device.")
            Return
        End If

        _D3D11Device = dX11Device.D3D11Device
        _D3D11Context = _D3D11Device.ImmediateContext

        ' If view creation fails, the viewport keeps its default value, so Width and Height read
        ' 0.
        If Not CreateRenderTargetView(dXGISwapChain) Then
            Return
        End If

        ' The origin is the top-left corner and the depth range runs from 0 to 1. An 800x600
        ' client covers pixels 0 to 799 across and 0 to 599 down.
        _D3D11ViewPort = New Viewport(0.0F, 0.0F, clientWidth, clientHeight, 0.0F, 1.0F)
    End Sub


    Public Sub Clear(ByVal context As DeviceContext, ByVal clearColor As SlimDX.Color4)
        If context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("Direct3DTarget.Clear: Invalid context.")
            Return
        End If

        ' The given context replaces the stored one, so later calls to the one-argument Clear also
        ' use it.
        _D3D11Context = context
        _D3D11Context.ClearRenderTargetView(_D3D11RenderTarget, clearColor)
    End Sub

    Public Sub Clear(ByVal clearColor As SlimDX.Color4)
        _D3D11Context.ClearRenderTargetView(_D3D11RenderTarget, clearColor)
    End Sub

    Private Function CreateRenderTargetView(ByVal dXGISwapChain As SlimDX.DXGI.SwapChain) As Boolean
        Dim backBuffer As Texture2D = Nothing
        Try
            ' Index 0 is the first back buffer. Finally releases this texture reference whether or
            ' not creation succeeds, and the view keeps its own reference.
            backBuffer = SlimDX.Direct3D11.Resource.FromSwapChain(Of Texture2D)(dXGISwapChain, 0)

            _D3D11RenderTarget = New RenderTargetView(_D3D11Device, backBuffer)
            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.RenderTargetViewCreationFailed
            Console.WriteLine("Direct3DTarget.CreateRenderTargetView: Error: " & ex.ToString())
            Return False
        Finally
            If Not backBuffer Is Nothing Then
                backBuffer.Dispose()
            End If
        End Try
    End Function


    '! \brief Implementation of the Dispose function.
    '!
    '!
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only the view is released here. The device and context belong to the DX11Device.
        If Not disposed Then
            If disposing Then
                ' release Unmanaged resources
                If Not _D3D11RenderTarget Is Nothing Then
                    _D3D11RenderTarget.Dispose()
                End If
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

End Class
