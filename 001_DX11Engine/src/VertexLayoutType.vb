''' <summary>
''' Vertex formats named by attribute set, numbered from 0 (PositionOnly) to 6 (PositionTextured).
''' </summary>
Public Module VertexLayoutType
    Public Enum VertexLayout
        PositionOnly = 0
        PositionNormal
        PositionNormalColored
        PositionNormalTextured
        PositionNormalColoredTextured

        PositionColored
        PositionTextured
    End Enum
End Module
