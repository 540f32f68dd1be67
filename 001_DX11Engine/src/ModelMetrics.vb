''' <summary>
''' Holds axis-aligned bounds, starting inverted so the first point sets them, plus per-axis
''' dimension and offset fields.
''' </summary>
Public Class ModelMetrics
    Public MinX As Single = Single.MaxValue
    Public MinY As Single = Single.MaxValue
    Public MinZ As Single = Single.MaxValue
    Public MaxX As Single = Single.MinValue
    Public MaxY As Single = Single.MinValue
    Public MaxZ As Single = Single.MinValue

    Public DimX As Single = 0
    Public DimY As Single = 0
    Public DimZ As Single = 0
    Public OffX As Single = 0
    Public OffY As Single = 0
    Public OffZ As Single = 0
End Class
