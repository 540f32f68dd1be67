''' <summary>
''' Public data holder for one named sub-object's vertex and triangle lists with their counts.
''' </summary>
Public Class SubObject3D
    Public SubObjectName As String
    Public TotalVertex As Integer
    Public TotalTriangle As Integer
    Public VertexArray As System.Collections.ArrayList
    Public TriangleArray As System.Collections.ArrayList
End Class
