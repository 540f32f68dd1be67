' Stand-in for SlimDX.Direct3D10 and SlimDX.Direct3D10_1: only what the Direct2D interop of the
' engine (Direct2DTarget) and XFileReader call. A plain stand-in: nothing is drawn.
' Written from the callers in 001_DX11Engine; only the members they call.
Namespace SlimDX.Direct3D10

    <Flags>
    Public Enum DeviceCreationFlags
        None = 0
        BgraSupport = 32
    End Enum

    Public Enum DriverType
        Hardware = 1
    End Enum

    Public Enum InputClassification
        PerVertexData = 0
    End Enum

    Public Class Texture2D
        Inherits ComObject
        Public Function AsSurface() As DXGI.Surface
            Return New DXGI.Surface()
        End Function
    End Class

End Namespace

Namespace SlimDX.Direct3D10_1

    Public Enum FeatureLevel
        Level_10_0 = &HA000
    End Enum

    Public Class Device1
        Inherits ComObject
        Public Sub New(adapter As DXGI.Adapter, driverType As Direct3D10.DriverType, flags As Direct3D10.DeviceCreationFlags, featureLevel As FeatureLevel)
        End Sub
        Public Function OpenSharedResource(Of T As {ComObject, New})(handle As IntPtr) As T
            Return New T()
        End Function
    End Class

End Namespace
