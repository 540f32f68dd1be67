''' <summary>
''' Three integer vertex indices that make up one triangular face.
''' </summary>
Public Module StandardFaceType

    Public Structure StdFace
        Public i1 As Integer
        Public i2 As Integer
        Public i3 As Integer
    End Structure

End Module
