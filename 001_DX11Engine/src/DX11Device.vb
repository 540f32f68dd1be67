' Sets up Direct3D on the first graphics adapter that DXGI reports: a DXGI factory, then the
' adapter from it, then a Direct3D 11 device on that adapter, and, if requested, a Direct3D 10.1
' device on the same adapter. Failures do not throw. The constructor records a code in LastError
' and returns early, so any later fields stay Nothing. Dispose raises Disposing first and then
' releases the objects in reverse order of creation.
Imports System
Imports SlimDX.DXGI
Imports SlimDX.Direct3D11
Imports SlimDX.Direct3D10_1

Public Class DX11Device
    Inherits IsDisposable

    Public Event Disposing()

    Private _DXGIFactory1 As Factory1
    Private _DXGIAdapter1 As Adapter1
    Private _D3D11Device As SlimDX.Direct3D11.Device
    Private _D3D10Device As SlimDX.Direct3D10_1.Device1
    ''' <summary>
    ''' Stays OK when construction succeeds. Otherwise it holds the single failure code that made
    ''' the constructor stop.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

    Public ReadOnly Property D3D11Device() As SlimDX.Direct3D11.Device
        Get
            Return _D3D11Device
        End Get
    End Property

    Public ReadOnly Property D3D10Device() As SlimDX.Direct3D10_1.Device1
        Get
            Return _D3D10Device
        End Get
    End Property

    Public ReadOnly Property Adapter1Description() As String
        Get
            Return _DXGIAdapter1.Description.Description
        End Get
    End Property

    Public ReadOnly Property Adapter1() As Adapter1
        Get
            Return _DXGIAdapter1
        End Get
    End Property

    Public ReadOnly Property Factory1() As Factory1
        Get
            Return _DXGIFactory1
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property


    ''' <summary>
    ''' The runtime tries the feature levels in level in array order and uses the first one the
    ''' adapter supports. The FeatureLevel value logged below is the one it chose.
    ''' </summary>
    Sub New(ByVal level As SlimDX.Direct3D11.FeatureLevel(), ByVal flags As SlimDX.Direct3D11.DeviceCreationFlags, Optional ByVal sharedDX10 As Boolean = False)
        _DXGIFactory1 = New SlimDX.DXGI.Factory1

        Console.WriteLine("DX11Device.New: Factory created.")

        Dim nbOfAdapters As Integer = _DXGIFactory1.GetAdapterCount()
        Console.WriteLine("DX11Device.New: Adapter count: " & nbOfAdapters.ToString())

        If nbOfAdapters > 0 Then
            ' Index 0 is the first enumerated adapter. The factory, the D3D11 device and the
            ' optional D3D10.1 device all work against this one adapter.
            _DXGIAdapter1 = _DXGIFactory1.GetAdapter1(0)

            Console.WriteLine("DX11Device.New: Using flags: " & flags.ToString())

            Try
                _D3D11Device = New SlimDX.Direct3D11.Device(_DXGIAdapter1, flags, level)
            Catch ex As Exception
                _LastError = EngineResultType.EngineResult.D3D11DeviceCreationFailed
                Console.WriteLine("DX11Device.New: D3D11 Error: " & ex.Message)
                ' Returning here leaves D3D11Device as Nothing, so callers must check LastError
                ' before they use the device.
                Return
            End Try

            Console.WriteLine("DX11Device.New: Device created: " & _DXGIAdapter1.Description.Description)
            Console.WriteLine("DX11Device.New: FeatureLevel: " & _D3D11Device.FeatureLevel.ToString())
        Else
            _LastError = EngineResultType.EngineResult.NoAdapterFound
            Console.WriteLine("DX11Device.New: No adapter found.")

            Return
        End If


        If sharedDX10 Then
            Try
                Dim dX10Flags As SlimDX.Direct3D10.DeviceCreationFlags
                dX10Flags = SlimDX.Direct3D10.DeviceCreationFlags.BgraSupport
                ' Uses a hardware driver at feature level 10_0 with BGRA support. If this fails,
                ' the D3D11 device stays valid but LastError reports D3D10DeviceCreationFailed.
                _D3D10Device = New SlimDX.Direct3D10_1.Device1(_DXGIAdapter1, SlimDX.Direct3D10.DriverType.Hardware, dX10Flags, SlimDX.Direct3D10_1.FeatureLevel.Level_10_0)
            Catch ex As Exception
                _LastError = EngineResultType.EngineResult.D3D10DeviceCreationFailed
                Console.WriteLine("DX11Device.New: D3D10 Error: " & ex.Message)
                Return
            End Try
        End If
    End Sub


    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                Console.WriteLine("DX11Device.Dispose: Disposing engine...")
                ' Raised before anything is released, so subscribers can dispose objects built on
                ' these devices while the devices still exist.
                RaiseEvent Disposing()

                ' Each release is guarded against Nothing because a constructor that returned
                ' early leaves later fields unset.
                If Not _D3D10Device Is Nothing Then
                    _D3D10Device.Dispose()
                End If
                If Not _D3D11Device Is Nothing Then
                    _D3D11Device.Dispose()
                End If
                If Not _DXGIAdapter1 Is Nothing Then
                    _DXGIAdapter1.Dispose()
                End If
                If Not _DXGIFactory1 Is Nothing Then
                    _DXGIFactory1.Dispose()
                End If

                Console.WriteLine("DX11Device.Dispose: Done.")
                ' release Unmanaged resources
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

End Class
