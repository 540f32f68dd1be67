''' <summary>
''' Pairs a start and count of entities and of vertices with an entity kind (face, line or point)
''' and a material index.
''' </summary>
Public Module ContentSubsetType
    Public Structure ContentSubset
        Public EntityType As ContentEntity
        Public StartEntity As Integer
        Public EntityCount As Integer
        Public StartVertex As Integer
        Public VertexCount As Integer
        Public MaterialID As Integer
    End Structure
    Public Enum ContentEntity
        Face
        Line
        Point
    End Enum
End Module
