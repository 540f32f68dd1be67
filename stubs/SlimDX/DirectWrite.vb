' Stand-in for SlimDX.DirectWrite (text formats and layouts for Direct2D). A plain stand-in: it
' measures nothing.
' Written from the callers in 001_DX11Engine and 003_StepViewer (Form1's axis labels).
Namespace SlimDX.DirectWrite

    Public Enum FactoryType
        Isolated = 1
    End Enum

    Public Enum FontWeight
        Bold = 700
    End Enum

    Public Enum FontStyle
        Normal = 0
    End Enum

    Public Enum FontStretch
        Normal = 5
    End Enum

    Public Class Factory
        Inherits ComObject
        Public Sub New(factoryType As FactoryType)
        End Sub
    End Class

    Public Class TextFormat
        Inherits ComObject
        Public Sub New(factory As Factory, familyName As String, weight As FontWeight, style As FontStyle, stretch As FontStretch, fontSize As Single, localeName As String)
        End Sub
    End Class

    Public Class TextLayout
        Inherits ComObject
        Public Sub New(factory As Factory, text As String, format As TextFormat, maxWidth As Single, maxHeight As Single)
        End Sub
    End Class

End Namespace
