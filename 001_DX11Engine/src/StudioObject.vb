Imports SlimDX
''' <summary>
''' Holds one loaded mesh. The arrays start as Nothing, so Indices, Faces and Vertices throw until
''' they are assigned.
''' </summary>
Public Class StudioObject
    Public IndexBuffer() As Int32               ' Index buffer
    Public VertexBuffer() As Vector3            ' Vertex positions
    Public TexCoords() As Vector2               ' Texture co-ordinates
    Public MaterialName As New List(Of String)    ' Name of material
    Public MaterialFaceSet As New List(Of Int32())  ' MaterialName(x) applies to MaterialFaceSet(x)

    Private _ObjName As String                  ' Name of object
    Public Property Name() As String
        Get
            Return _ObjName
        End Get
        Set(ByVal Value As String)
            _ObjName = Value
        End Set
    End Property

    ' Information relating to boundaries
    Private _Metrics As New ModelMetrics

    ' Returns the number of indices in the mesh
    Public ReadOnly Property Indices() As Integer
        Get
            Return IndexBuffer.Length
        End Get
    End Property

    ' Returns the number of faces in the mesh
    Public ReadOnly Property Faces() As Integer
        Get
            ' Assumes a triangle list with three indices per face. A remainder is dropped by
            ' integer division.
            Return IndexBuffer.Length \ 3
        End Get
    End Property

    ' Returns the number of vertices in the mesh
    Public ReadOnly Property Vertices() As Integer
        Get
            Return VertexBuffer.Length
        End Get
    End Property

    ' Retains boundary measurements
    Public Property Metrics() As ModelMetrics
        Get
            Return _Metrics
        End Get
        Set(ByVal Value As ModelMetrics)
            ' The derived fields are computed only here, from Min and Max, so changing Min or Max
            ' later does not update them. For MinX -2 and MaxX 6: DimX 8, OffX 2.
            _Metrics = Value
            _Metrics.DimX = Math.Abs(_Metrics.MinX - _Metrics.MaxX)
            _Metrics.DimY = Math.Abs(_Metrics.MinY - _Metrics.MaxY)
            _Metrics.DimZ = Math.Abs(_Metrics.MinZ - _Metrics.MaxZ)
            _Metrics.OffX = (_Metrics.MinX + _Metrics.MaxX) / 2.0F
            _Metrics.OffY = (_Metrics.MinY + _Metrics.MaxY) / 2.0F
            _Metrics.OffZ = (_Metrics.MinZ + _Metrics.MaxZ) / 2.0F
        End Set
    End Property
End Class
