' Stand-in for SlimDX.DirectWrite (text formats and layouts for Direct2D). A plain stand-in: it
' keeps what it is given and measures nothing. The classes are Partial so that a member the
' viewer's drawing code needs can be added in a separate file.
' Written from the callers in 001_DX11Engine and 003_StepViewer (Form1's axis labels).
Namespace SlimDX.DirectWrite

    Public Enum FactoryType
        [Shared] = 0
        Isolated = 1
    End Enum

    Public Enum FontWeight
        Normal = 400
        Bold = 700
    End Enum

    Public Enum FontStyle
        Normal = 0
        Italic = 2
    End Enum

    Public Enum FontStretch
        Normal = 5
    End Enum

    Partial Public Class Factory
        Inherits ComObject
        Public Sub New(factoryType As FactoryType)
        End Sub
    End Class

    Partial Public Class TextFormat
        Inherits ComObject
        Public ReadOnly Property FontFamilyName As String
        Public ReadOnly Property FontWeight As FontWeight
        Public ReadOnly Property FontStyle As FontStyle
        Public ReadOnly Property FontStretch As FontStretch
        Public ReadOnly Property FontSize As Single
        Public ReadOnly Property LocaleName As String
        Public Sub New(factory As Factory, familyName As String, weight As FontWeight, style As FontStyle, stretch As FontStretch, fontSize As Single, localeName As String)
            _FontFamilyName = familyName
            _FontWeight = weight
            _FontStyle = style
            _FontStretch = stretch
            _FontSize = fontSize
            _LocaleName = localeName
        End Sub
    End Class

    Partial Public Class TextLayout
        Inherits ComObject
        Public ReadOnly Property Text As String
        Public ReadOnly Property Format As TextFormat
        Public ReadOnly Property MaxWidth As Single
        Public ReadOnly Property MaxHeight As Single
        Public Sub New(factory As Factory, text As String, format As TextFormat, maxWidth As Single, maxHeight As Single)
            _Text = text
            _Format = format
            _MaxWidth = maxWidth
            _MaxHeight = maxHeight
        End Sub
    End Class

End Namespace
