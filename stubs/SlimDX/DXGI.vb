' Stand-in for SlimDX.DXGI (factory, adapter, swap chain, formats, shared resources).
' A plain stand-in: one adapter, a swap chain that presents nothing.
' Written from the callers in 001_DX11Engine and 003_StepViewer; only the members they call.
Namespace SlimDX.DXGI

    Public Enum Format
        Unknown = 0
        R32G32B32A32_Float = 2
        R32G32B32_Float = 6
        R16G16B16A16_Float = 10
        R16G16B16A16_UNorm = 11
        R16G16B16A16_SNorm = 13
        R16G16B16A16_SInt = 14
        R32G32_Float = 16
        R10G10B10A2_UNorm = 24
        R10G10B10A2_UInt = 25
        R8G8B8A8_UNorm = 28
        R8G8B8A8_UInt = 30
        R16G16_Float = 34
        R16G16_UNorm = 35
        R16G16_SNorm = 37
        R16G16_SInt = 38
        D32_Float = 40
        R32_Float = 41
        R32_UInt = 42
        D24_UNorm_S8_UInt = 45
        R16_Float = 54
        R16_UInt = 57
        B8G8R8A8_UNorm = 87
    End Enum

    Public Enum DisplayModeScaling
        Unspecified = 0
    End Enum

    Public Enum DisplayModeScanlineOrdering
        Unspecified = 0
    End Enum

    <Flags>
    Public Enum PresentFlags
        None = 0
    End Enum

    <Flags>
    Public Enum SwapChainFlags
        None = 0
    End Enum

    Public Enum SwapEffect
        Discard = 0
    End Enum

    <Flags>
    Public Enum Usage
        RenderTargetOutput = 32
    End Enum

    <Flags>
    Public Enum WindowAssociationFlags
        IgnoreAltEnter = 4
    End Enum

    Public Structure AdapterDescription1
        Public ReadOnly Property Description As String
        Public Sub New(description As String)
            _Description = description
        End Sub
    End Structure

    Public Class Adapter
        Inherits ComObject
    End Class

    Public Class Adapter1
        Inherits Adapter
        ''' <summary>
        ''' The description is a fixed text; on real DXGI it names the installed graphics adapter.
        ''' </summary>
        Public ReadOnly Property Description As New AdapterDescription1("SlimDX stand-in adapter (draws nothing)")
    End Class

    Public Class Factory
        Inherits ComObject
        Public Sub SetWindowAssociation(windowHandle As IntPtr, flags As WindowAssociationFlags)
        End Sub
    End Class

    Public Class Factory1
        Inherits Factory
        ''' <summary>
        ''' This always reports one adapter, whatever the machine has, while real DXGI enumerates
        ''' every adapter present.
        ''' </summary>
        Public Function GetAdapterCount() As Integer
            Return 1
        End Function
        Public Function GetAdapter1(index As Integer) As Adapter1
            If index <> 0 Then Throw New ArgumentOutOfRangeException(NameOf(index))
            Return New Adapter1()
        End Function
    End Class

    Public Structure SampleDescription
        Public Property Count As Integer
        Public Property Quality As Integer
        Public Sub New(count As Integer, quality As Integer)
            Me.Count = count
            Me.Quality = quality
        End Sub
    End Structure

    Public Structure ModeDescription
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property RefreshRate As Rational
        Public Property Format As Format
        Public Property ScanlineOrdering As DisplayModeScanlineOrdering
        Public Property Scaling As DisplayModeScaling
    End Structure

    Public Structure SwapChainDescription
        Public Property ModeDescription As ModeDescription
        Public Property SampleDescription As SampleDescription
        Public Property Usage As Usage
        Public Property BufferCount As Integer
        Public Property OutputHandle As IntPtr
        Public Property IsWindowed As Boolean
        Public Property SwapEffect As SwapEffect
        Public Property Flags As SwapChainFlags
    End Structure

    Public Class SwapChain
        Inherits ComObject
        Public Property IsFullScreen As Boolean

        Public Sub New(factory As Factory, device As ComObject, description As SwapChainDescription)
        End Sub

        Public Function Present(syncInterval As Integer, flags As PresentFlags) As Result
            Return New Result
        End Function

        Public Function ResizeBuffers(count As Integer, width As Integer, height As Integer, format As Format, flags As SwapChainFlags) As Result
            Return New Result
        End Function
    End Class

    Public Class Surface
        Inherits ComObject
    End Class

    ''' <summary>The DXGI view of a shared texture.</summary>
    Public Class Resource
        Inherits ComObject
        Public ReadOnly Property SharedHandle As IntPtr
        Public Sub New(resource As IComObject)
            ' Every Resource gets the same fixed handle whatever texture it wraps, while real DXGI
            ' returns that texture's own shared handle.
            _SharedHandle = New IntPtr(1)
        End Sub
    End Class

    Public Class KeyedMutex
        Inherits ComObject
        Public Sub New(resource As IComObject)
        End Sub
        ''' <summary>
        ''' Acquire returns at once and ignores the key and the timeout, while real DXGI waits until
        ''' the key is released to it.
        ''' </summary>
        Public Function Acquire(key As Long, milliseconds As Integer) As Result
            Return New Result
        End Function
        Public Function Release(key As Long) As Result
            Return New Result
        End Function
    End Class

End Namespace
