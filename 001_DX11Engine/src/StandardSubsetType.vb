''' <summary>
''' Index count, start index and base vertex of one indexed draw range.
''' </summary>
Public Module StandardSubsetType
    Public Structure StdSubset
        Public IndexCount As Integer
        Public StartIndex As Integer
        Public BaseVertex As Integer
    End Structure
End Module
