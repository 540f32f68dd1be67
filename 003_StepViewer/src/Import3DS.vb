''' <summary>
''' The reader behind the 3DS import (_3ds form): the file's bytes go in through ByteArray,
''' ReadFile turns every mesh of the file (object 0x4000 with its name, triangle mesh 0x4100,
''' vertex list 0x4110, face list 0x4120, inside main 0x4D4D and editor 0x3D3D) into one
''' SubObject3D of SubObjectArray, with 0-based vertex indices in its triangles. The chunks are
''' read by 001's StudioReader, which reads from a file, so the bytes are handed to it through a
''' temporary file.
''' </summary>
Public Class Import3DS
    Inherits DX11Engine.StudioReader

    Public ByteArray() As Byte
    Public SubObjectArray As New ArrayList

    Public Sub Init()
        ByteArray = Nothing
        SubObjectArray = New ArrayList
    End Sub

    Public Sub ReadFile()
        Dim datei As String = System.IO.Path.GetTempFileName()
        Dim teil As SubObject3D
        Dim punkt As vertex
        Dim dreieck As Triangle
        Dim i As Integer

        SubObjectArray = New ArrayList
        System.IO.File.WriteAllBytes(datei, ByteArray)
        Read3DSFile(datei)
        System.IO.File.Delete(datei)
        If Not IsValid Then Exit Sub

        For Each o As DX11Engine.StudioObject In StudioObjectList
            teil = New SubObject3D
            teil.SubObjectName = o.Name
            teil.VertexArray = New ArrayList
            teil.TriangleArray = New ArrayList
            If o.VertexBuffer IsNot Nothing Then
                For i = 0 To o.VertexBuffer.Length - 1
                    punkt = New vertex
                    punkt.X = o.VertexBuffer(i).X
                    punkt.Y = o.VertexBuffer(i).Y
                    punkt.Z = o.VertexBuffer(i).Z
                    teil.VertexArray.Add(punkt)
                Next i
            End If
            If o.IndexBuffer IsNot Nothing Then
                For i = 0 To o.IndexBuffer.Length - 3 Step 3
                    dreieck = New Triangle
                    dreieck.V1 = o.IndexBuffer(i)
                    dreieck.V2 = o.IndexBuffer(i + 1)
                    dreieck.V3 = o.IndexBuffer(i + 2)
                    teil.TriangleArray.Add(dreieck)
                Next i
            End If
            teil.TotalVertex = teil.VertexArray.Count
            teil.TotalTriangle = teil.TriangleArray.Count
            SubObjectArray.Add(teil)
        Next
    End Sub

End Class
