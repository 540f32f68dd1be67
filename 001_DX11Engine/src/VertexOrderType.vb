''' <summary>
''' Two-value enumeration VertexOrder, with cw = 0 and ccw = 1.
''' </summary>
Public Module VertexOrderType
    Public Enum VertexOrder
        cw = 0
        ccw
    End Enum
End Module
