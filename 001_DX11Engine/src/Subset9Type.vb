''' <summary>
''' Face and vertex ranges, each given as a start and count, plus a material index.
''' </summary>
Public Module Subset9Type
    Public Structure Subset9
        Public StartFace As Integer
        Public FaceCount As Integer
        Public StartVertex As Integer
        Public VertexCount As Integer
        Public MaterialID As Integer
    End Structure
End Module
