''' <summary>
''' Two integer vertex indices that make up one line segment.
''' </summary>
Public Module StandardLineType

    Public Structure StdLine
        Public i1 As Integer
        Public i2 As Integer
    End Structure

End Module
