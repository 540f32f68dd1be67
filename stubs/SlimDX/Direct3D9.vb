' Stand-in for SlimDX.Direct3D9: only what XFileReader calls, i.e. a null-reference device and
' Mesh.FromFile, which here reads a text DirectX .x file itself (see XFile.vb) and lays out its
' vertex buffer (position, normal, texture coordinates), index buffer, attribute table and
' materials the way the reader expects them. Nothing is drawn.
' Written from the callers in 001_DX11Engine (XFileReader.vb); only the members they call.
Namespace SlimDX.Direct3D9

    Public Enum Format
        Unknown = 0
        A8R8G8B8 = 21
        VertexData = 100
        Index16 = 101
        Index32 = 102
    End Enum

    Public Enum Pool
        SystemMemory = 2
    End Enum

    Public Enum ResourceType
        VertexBuffer = 6
        IndexBuffer = 7
    End Enum

    <Flags>
    Public Enum Usage
        None = 0
    End Enum

    <Flags>
    Public Enum LockFlags
        None = 0
    End Enum

    <Flags>
    Public Enum MeshFlags
        SystemMemory = &H110
    End Enum

    <Flags>
    Public Enum CreateFlags
        HardwareVertexProcessing = &H40
    End Enum

    Public Enum DeviceType
        NullReference = 4
    End Enum

    Public Enum SwapEffect
        Discard = 1
        Copy = 3
    End Enum

    ''' <summary>Fixed-function vertex format bits.</summary>
    <Flags>
    Public Enum VertexFormat
        Position = 2
        Normal = &H10
        Texture1 = &H100
    End Enum

    Public Enum DeclarationType
        Float1 = 0
        Float2 = 1
        Float3 = 2
        Float4 = 3
        Color = 4
        UByte4 = 5
        Short2 = 6
        Short4 = 7
        UByte4N = 8
        Short2N = 9
        Short4N = 10
        UShort2N = 11
        UShort4N = 12
        UDec3 = 13
        Dec3N = 14
        HalfTwo = 15
        HalfFour = 16
        Unused = 17
    End Enum

    Public Enum DeclarationMethod
        [Default] = 0
    End Enum

    Public Enum DeclarationUsage
        Position = 0
        Normal = 3
        PointSize = 4
        TextureCoordinate = 5
        TessellateFactor = 8
        PositionTransformed = 9
    End Enum

    Public Class Direct3D
        Inherits ComObject
    End Class

    Public Class PresentParameters
        Public Property BackBufferWidth As Integer
        Public Property BackBufferHeight As Integer
        Public Property BackBufferFormat As Format
        Public Property BackBufferCount As Integer
        Public Property SwapEffect As SwapEffect
        Public Property Windowed As Boolean
    End Class

    Public Class Device
        Inherits ComObject
        Public Sub New(direct3D As Direct3D, adapter As Integer, deviceType As DeviceType, controlHandle As IntPtr, createFlags As CreateFlags, ParamArray presentParameters() As PresentParameters)
        End Sub
    End Class

    Public Structure VertexElement
        Public Property Stream As Short
        Public Property Offset As Short
        Public Property Type As DeclarationType
        Public Property Method As DeclarationMethod
        Public Property Usage As DeclarationUsage
        Public Property UsageIndex As Byte
        Public Sub New(stream As Short, offset As Short, type As DeclarationType, method As DeclarationMethod, usage As DeclarationUsage, usageIndex As Byte)
            Me.Stream = stream
            Me.Offset = offset
            Me.Type = type
            Me.Method = method
            Me.Usage = usage
            Me.UsageIndex = usageIndex
        End Sub
        ''' <summary>The element that ends a declaration.</summary>
        Friend Shared ReadOnly Property VertexDeclarationEnd As VertexElement
            Get
                Return New VertexElement(255, 0, DeclarationType.Unused, DeclarationMethod.Default, 0, 0)
            End Get
        End Property
    End Structure

    Public Structure AttributeRange
        Public Property AttribId As Integer
        Public Property FaceStart As Integer
        Public Property FaceCount As Integer
        Public Property VertexStart As Integer
        Public Property VertexCount As Integer
    End Structure

    Public Structure Material
        Public Property Diffuse As Color4
        Public Property Ambient As Color4
        Public Property Specular As Color4
        Public Property Emissive As Color4
        Public Property Power As Single
    End Structure

    Public Structure ExtendedMaterial
        Public Property MaterialD3D As Material
        Public Property TextureFileName As String
    End Structure

    Public Class EffectInstance
    End Class

    Public Structure VertexBufferDescription
        Public Property Format As Format
        Public Property Type As ResourceType
        Public Property Usage As Usage
        Public Property Pool As Pool
        Public Property SizeInBytes As Integer
        Public Property FVF As VertexFormat
    End Structure

    Public Structure IndexBufferDescription
        Public Property Format As Format
        Public Property Type As ResourceType
        Public Property Usage As Usage
        Public Property Pool As Pool
        Public Property SizeInBytes As Integer
    End Structure

    ''' <summary>A mesh's vertex or index buffer: its description and its bytes.</summary>
    Public Class MeshBuffer(Of TDescription)
        Inherits ComObject
        Public ReadOnly Property Description As TDescription
        Friend ReadOnly Bytes As Byte()
        Friend Sub New(description As TDescription, bytes As Byte())
            _Description = description
            Me.Bytes = bytes
        End Sub
    End Class

    Public MustInherit Class BaseMesh
        Inherits ComObject
        Public ReadOnly Property FaceCount As Integer
        Public ReadOnly Property VertexCount As Integer
        Public ReadOnly Property BytesPerVertex As Integer
        Public ReadOnly Property VertexFormat As VertexFormat
        Public ReadOnly Property VertexBuffer As MeshBuffer(Of VertexBufferDescription)
        Public ReadOnly Property IndexBuffer As MeshBuffer(Of IndexBufferDescription)
        Private ReadOnly _Declaration As VertexElement()
        Private ReadOnly _AttributeTable As AttributeRange()

        Protected Sub New(faceCount As Integer, vertexCount As Integer, declaration As VertexElement(), fvf As VertexFormat,
                          vertexBytes As Byte(), indexBytes As Byte(), indexFormat As Format, attributeTable As AttributeRange())
            _FaceCount = faceCount
            _VertexCount = vertexCount
            ' Bytes per vertex come from the buffer length divided by the vertex count, so 320
            ' bytes for 10 vertices gives 32, and no vertices gives 0. D3DX takes this value from
            ' the vertex format instead.
            _BytesPerVertex = If(vertexCount = 0, 0, vertexBytes.Length \ vertexCount)
            _VertexFormat = fvf
            _Declaration = declaration
            _AttributeTable = attributeTable
            _VertexBuffer = New MeshBuffer(Of VertexBufferDescription)(New VertexBufferDescription With {.Format = Format.VertexData, .Type = ResourceType.VertexBuffer,
                .Pool = Pool.SystemMemory, .SizeInBytes = vertexBytes.Length, .FVF = fvf}, vertexBytes)
            _IndexBuffer = New MeshBuffer(Of IndexBufferDescription)(New IndexBufferDescription With {.Format = indexFormat, .Type = ResourceType.IndexBuffer,
                .Pool = Pool.SystemMemory, .SizeInBytes = indexBytes.Length}, indexBytes)
        End Sub

        ''' <summary>The vertex elements, ended by VertexElement.VertexDeclarationEnd.</summary>
        Public Function GetDeclaration() As VertexElement()
            Return CType(_Declaration.Clone(), VertexElement())
        End Function

        Public Function GetAttributeTable() As AttributeRange()
            Return If(_AttributeTable Is Nothing, Nothing, CType(_AttributeTable.Clone(), AttributeRange()))
        End Function

        Public Function LockVertexBuffer(flags As LockFlags) As DataStream
            Return New DataStream(_VertexBuffer.Bytes, True, True)
        End Function
        Public Function UnlockVertexBuffer() As Result
            Return New Result
        End Function
        Public Function LockIndexBuffer(flags As LockFlags) As DataStream
            Return New DataStream(_IndexBuffer.Bytes, True, True)
        End Function
        Public Function UnlockIndexBuffer() As Result
            Return New Result
        End Function
    End Class

    Public Class Mesh
        Inherits BaseMesh
        Private ReadOnly _Materials As ExtendedMaterial()

        Friend Sub New(faceCount As Integer, vertexCount As Integer, declaration As VertexElement(), fvf As VertexFormat,
                       vertexBytes As Byte(), indexBytes As Byte(), indexFormat As Format, attributeTable As AttributeRange(), materials As ExtendedMaterial())
            MyBase.New(faceCount, vertexCount, declaration, fvf, vertexBytes, indexBytes, indexFormat, attributeTable)
            _Materials = materials
        End Sub

        ''' <summary>Reads a text .x file; binary and compressed ones are refused with NotSupportedException.</summary>
        Public Shared Function FromFile(device As Device, fileName As String, flags As MeshFlags) As Mesh
            ' The device and flags are ignored and the file is parsed by XFile.Load, not by D3DX,
            ' and the mesh's buffers are described as system memory whatever flags are passed.
            Return XFile.Load(fileName)
        End Function

        ''' <summary>The file's materials, or Nothing when it has no MeshMaterialList.</summary>
        Public Function GetMaterials() As ExtendedMaterial()
            Return If(_Materials Is Nothing, Nothing, CType(_Materials.Clone(), ExtendedMaterial()))
        End Function

        ''' <summary>One (empty) effect instance per material.</summary>
        Public Function GetEffects() As EffectInstance()
            ' Every entry of this array is Nothing, and its length is the material count, or 0
            ' without materials. D3DX fills each entry with that material's effect settings.
            Return New EffectInstance(If(_Materials Is Nothing, 0, _Materials.Length) - 1) {}
        End Function
    End Class

End Namespace
