' Loads a DirectX .x model through a Direct3D 9 mesh created on a null reference device, and
' exposes its geometry, vertex layout and materials in forms that Direct3D 9, Direct3D 10 and
' other consumers can use. ReadXFile must run first. It loads the mesh, fills the protected
' description structures (mesh info, buffer descriptions, vertex declarations translated to D3D10
' input elements, attribute ranges and materials) and sets the valid flag that the other readers
' check. CreateRawData then locks the mesh buffers to decode indices, positions, normals and UVs
' into managed arrays while gathering bounding metrics. CreateCompactData, which needs that raw
' data, rebuilds a per-subset deduplicated position list with matching indices. Getters copy the
' stored structures or raw buffer bytes back out and report trouble through LastError and console
' messages rather than exceptions, and Dispose releases the mesh, device and host form the
' instance owns.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Imports Microsoft.VisualBasic.CompilerServices

Imports SlimDX
Imports SlimDX.Direct3D9

''' <summary>
''' Derived classes drive loading through the protected ReadXFile, CreateRawData and
''' CreateCompactData and then read the protected arrays; the constructor must have created the null
''' device first, since ReadXFile loads the mesh onto it.
''' </summary>
Public MustInherit Class XFileReader
    Inherits IsDisposable


#Region "Structures to be filled"


    ''' <summary>
    ''' Copied straight from the loaded mesh in ReadXFile; BytesPerVertex is the stride every vertex
    ''' reader below uses to step through the locked vertex buffer one vertex at a time.
    ''' </summary>
    Protected Structure XFileMeshInfo
        Public FaceCount As Integer
        Public VertexCount As Integer
        Public BytesPerVertex As Integer
        Public VertexFormat As VertexFormat
    End Structure
    ''' <summary>
    ''' Filled from the mesh's vertex buffer description; FileDescription prints it and nothing else
    ''' in this class reads it back.
    ''' </summary>
    Protected Structure XFileVertexBufferDescription
        Public Format As Format
        Public Type As ResourceType
        Public Usage As Usage
        Public Pool As Pool
        Public Size As UInteger
        Public FVF As VertexFormat
    End Structure
    ''' <summary>
    ''' Filled from the mesh's index buffer description; its Format decides which format getter
    ''' result is returned and whether indices are 2 or 4 bytes wide.
    ''' </summary>
    Protected Structure XFileIndexBufferDescription
        Public Format As Format
        Public Type As ResourceType
        Public Usage As Usage
        Public Pool As Pool
        Public Size As UInteger
    End Structure
    ''' <summary>
    ''' One entry per real declaration element, with the terminating end element left out; Offset is
    ''' the byte position of the element inside one vertex, which the raw readers use to slice each
    ''' vertex.
    ''' </summary>
    Protected Structure XFileVertexElement9
        Public Stream As UShort
        Public Offset As UShort
        Public Type As DeclarationType
        Public Method As DeclarationMethod
        Public Usage As DeclarationUsage
        Public UsageIndex As Byte
    End Structure
    ''' <summary>
    ''' Built from the same source element as the Declaration9 entry at the same index, so
    ''' Declaration9(i) and Declaration10(i) always describe the same vertex element.
    ''' </summary>
    Protected Structure XFileInputElement10
        Public SemanticName As String
        Public SemanticIndex As Integer
        Public AlignedByteOffset As Integer
        Public Slot As Integer
        Public Classification As SlimDX.Direct3D10.InputClassification
        Public InstanceDataStepRate As Integer
        Public Format As DXGI.Format
    End Structure
    ''' <summary>
    ''' FaceStart and FaceCount count triangles, so the matching index range starts at FaceStart * 3
    ''' and spans FaceCount * 3 entries, as CompactBuffers computes.
    ''' </summary>
    Protected Structure XFileAttributeRange
        Public AttribId As Integer
        Public FaceStart As Integer
        Public FaceCount As Integer
        Public VertexStart As Integer
        Public VertexCount As Integer
    End Structure
    ''' <summary>
    ''' TextureFilename is the only field not carried into the plain Material9 copies returned by
    ''' GetD3DMaterials.
    ''' </summary>
    Protected Structure XFileMaterial
        Public Diffuse As Color4
        Public Ambient As Color4
        Public Specular As Color4
        Public Emissive As Color4
        Public Power As Single
        Public TextureFilename As String
    End Structure


    Protected MeshInfo As XFileMeshInfo
    Protected VertexBufferInfo As XFileVertexBufferDescription
    Protected IndexBufferInfo As XFileIndexBufferDescription
    ''' <summary>
    ''' Both declaration arrays are resized together in ReadXFile and share length and indexing.
    ''' </summary>
    Protected Declaration9() As XFileVertexElement9
    Protected Declaration10() As XFileInputElement10
    ''' <summary>
    ''' Filled from the mesh's attribute table, or with a single range covering the whole mesh when
    ''' the mesh returns no table.
    ''' </summary>
    Protected AttribRange() As XFileAttributeRange
    ''' <summary>
    ''' Filled from the mesh materials, or with one all-zero material with Power 1 and an empty
    ''' texture name when the mesh returns none.
    ''' </summary>
    Protected ExtMaterial() As XFileMaterial


#End Region

#Region "Structures to be filled (optional)"


    ' For useful runtime data
    Protected RawIndex As Integer()
    ''' <summary>
    ''' One entry per vertex, indexed by the values in RawIndex; ReadVertexBufferPosition fills only
    ''' this array.
    ''' </summary>
    Protected RawPosition As Vector3()
    ''' <summary>
    ''' Allocated only by ReadVertexBuffer and only when a Float3 normal element is declared.
    ''' </summary>
    Protected RawNormal As Vector3()
    ''' <summary>
    ''' Allocated only by ReadVertexBuffer and only when texture coordinate set 0 is declared as
    ''' Float2.
    ''' </summary>
    Protected RawUV As Vector2()


    ' Compact the data for usage in eg. XNA
    Protected CompactIndex As List(Of Integer)
    ''' <summary>
    ''' Holds positions only, since CompactBuffers copies from RawPosition and nothing else.
    ''' </summary>
    Protected CompactVertex As List(Of Vector3) 'must be templated class
    ''' <summary>
    ''' One entry per attribute range, with VertexStart and VertexCount rewritten to point into
    ''' CompactVertex.
    ''' </summary>
    Protected CompactSubset As List(Of XFileAttributeRange)


#End Region


#Region "Private Fields"


    ' Error handling
    Private _LastError As EngineResultType.EngineResult

    ' Public meta information about the imported X-file
    Private _XFileName As String
    Private _XFileDate As Date
    Private _XFileSize As Long

    ''' <summary>
    ''' Replaced by a new instance in each ReadXFile; the raw readers widen its minimum and maximum
    ''' per vertex, and CreateRawData derives dimensions and centre from them.
    ''' </summary>
    Private _Metrics As ModelMetrics

    ' Internal state of the XFileReader object
    Private _IsValid As Boolean
    ''' <summary>
    ''' Declared as Object but only ever holds a Boolean; with late binding it is compared to True
    ''' and False and converted with CBool.
    ''' </summary>
    Private _RawData As Object
    ''' <summary>
    ''' Set to True only at the end of CompactBuffers and reset by ReadXFile.
    ''' </summary>
    Private _CompactData As Boolean

    ' Temp helper members
    Private _CurrentVertexCount As Integer
    ''' <summary>
    ''' Value of _CurrentVertexCount when the current subset began, which bounds the duplicate
    ''' search in CompactAddVertex to the current subset.
    ''' </summary>
    Private _PreviousVertexCount As Integer


#End Region


#Region "Private to Direct3D 9 graphics"


    ''' <summary>
    ''' Exists only to supply a window handle for creating the null device, and is disposed with it.
    ''' </summary>
    Private _D3D9Form As System.Windows.Forms.Form
    Private _D3D9Device As SlimDX.Direct3D9.Device
    ''' <summary>
    ''' Created in system memory by ReadXFile so its buffers can be locked and read back on the CPU.
    ''' </summary>
    Private _D3D9Mesh As SlimDX.Direct3D9.Mesh


#End Region


#Region "Public Properties"


    Public ReadOnly Property FileName() As String
        Get
            Return _XFileName
        End Get
    End Property

    Public ReadOnly Property FileSize() As Long
        Get
            Return _XFileSize
        End Get
    End Property

    Public ReadOnly Property FileDate() As Date
        Get
            Return _XFileDate
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            ' Rebuilds the whole text report on each read.
            Return FileDescription()
        End Get
    End Property

    ' Is the x-file valid
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return _IsValid
        End Get
    End Property
    ' Has raw data been created?
    Public ReadOnly Property RawDataExists() As Boolean
        Get
            ' True only after CreateRawData successfully decoded the vertex buffer, because
            ' _RawData takes the Boolean result of the vertex reader.
            Return CBool(_RawData)
        End Get
    End Property
    ' Has compact data been created?
    Public ReadOnly Property CompactDataExists() As Boolean
        Get
            Return _CompactData
        End Get
    End Property

    ' Metrics
    Public ReadOnly Property Metrics() As ModelMetrics
        Get
            Return _Metrics
        End Get
    End Property


    ' Error handling
    Public Property LastError() As EngineResultType.EngineResult

        Protected Set(ByVal value As EngineResultType.EngineResult)
            ' Only derived classes may set the error; every public getter overwrites it as part of
            ' its own call.
            _LastError = value
        End Set
        Get
            Return _LastError
        End Get
    End Property

#End Region


#Region "Constructors and Destructors"

    ''' <summary>
    ''' Leaves the instance invalid until a derived class calls ReadXFile; the null device has to
    ''' exist before then because the mesh is loaded onto it.
    ''' </summary>
    Public Sub New()
        ' Set some defaults.
        _IsValid = False
        _RawData = False
        _CompactData = False
        _LastError = EngineResultType.EngineResult.OK

        ' CYA. Try to create a null device. 
        ' If this fails, MS Mesh interface will not work.
        Me.CreateNullReferenceDevice()

        ' When no device was made, the constructor records the failure in LastError and returns;
        ' callers should check LastError before loading.
        If _D3D9Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.NullDeviceCreationFailed

            Console.WriteLine("XFileReader.New: Failed to create null device.")
            Return
        End If

    End Sub

#End Region


#Region "Public Functions"


    ' These data are returned in their Direct3D equivelents.

    ' Return the D3D9 attribute buffer
    Public Function GetAttributeRanges() As SlimDX.Direct3D9.AttributeRange()
        ' Reset first, so LastError afterwards reflects only this call.
        _LastError = EngineResultType.EngineResult.OK

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound

            Console.WriteLine("XFileReader.GetAttributeRanges: No data found.")

            ' On invalid data the result is a one-element array holding a default range, not an
            ' empty array, so callers must check LastError rather than the length.
            Return New SlimDX.Direct3D9.AttributeRange(0) {}
        Else
            ' Field-by-field copy into a fresh SlimDX array, so callers cannot change the stored
            ' AttribRange through the result.
            Dim MyAttributeRange(AttribRange.Length - 1) As SlimDX.Direct3D9.AttributeRange
            For i As Integer = 0 To AttribRange.Length - 1
                MyAttributeRange(i).AttribId = AttribRange(i).AttribId
                MyAttributeRange(i).FaceStart = AttribRange(i).FaceStart
                MyAttributeRange(i).FaceCount = AttribRange(i).FaceCount
                MyAttributeRange(i).VertexStart = AttribRange(i).VertexStart
                MyAttributeRange(i).VertexCount = AttribRange(i).VertexCount
            Next
            Return MyAttributeRange
        End If
    End Function

    ' Return the D3DMATERIAL9 material
    Public Function GetD3DMaterials() As Material9Type.Material9()
        _LastError = EngineResultType.EngineResult.OK

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound

            Console.WriteLine("XFileReader.GetD3DMaterials: No data found.")

            ' As with the other getters, a failure yields one default material rather than an
            ' empty array.
            Return New Material9Type.Material9(0) {}
        Else
            ' Only the five colour and power fields are copied; the texture name is dropped here
            ' and returned by GetD3DXMaterials instead.
            Dim MyMaterials(ExtMaterial.Length - 1) As Material9Type.Material9
            For i As Integer = 0 To ExtMaterial.Length - 1
                MyMaterials(i).Diffuse = ExtMaterial(i).Diffuse
                MyMaterials(i).Ambient = ExtMaterial(i).Ambient
                MyMaterials(i).Specular = ExtMaterial(i).Specular
                MyMaterials(i).Emissive = ExtMaterial(i).Emissive
                MyMaterials(i).Power = ExtMaterial(i).Power
            Next
            Return MyMaterials
        End If
    End Function

    ' Returns the D3DMATERIAL9/D3DXMATERIAL materials and textures
    Public Function GetD3DXMaterials() As Material9Type.Material9x()
        _LastError = EngineResultType.EngineResult.OK

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound

            Console.WriteLine("XFileReader.GetD3DXMaterials: No data found.")

            Return New Material9Type.Material9x(0) {}
        Else
            ' Pairs each material with its texture file name in the same order as the attribute
            ' ids, which index into this array.
            Dim MyMaterials(ExtMaterial.Length - 1) As Material9Type.Material9x
            For i As Integer = 0 To ExtMaterial.Length - 1
                MyMaterials(i).MatD3D.Diffuse = ExtMaterial(i).Diffuse
                MyMaterials(i).MatD3D.Ambient = ExtMaterial(i).Ambient
                MyMaterials(i).MatD3D.Specular = ExtMaterial(i).Specular
                MyMaterials(i).MatD3D.Emissive = ExtMaterial(i).Emissive
                MyMaterials(i).MatD3D.Power = ExtMaterial(i).Power
                MyMaterials(i).TextureFilename = ExtMaterial(i).TextureFilename
            Next
            Return MyMaterials
        End If
    End Function

    Public Function GetTextureFileNames() As String()
        _LastError = EngineResultType.EngineResult.OK

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound

            Console.WriteLine("XFileReader.GetTextureFileNames: No data found.")

            Return New String(0) {}
        Else
            ' One name per material, in material order; materials without a texture give whatever
            ' name the mesh reported, and the fallback material gives an empty string.
            Dim MyTextureFileNames(ExtMaterial.Length - 1) As String
            For i As Integer = 0 To ExtMaterial.Length - 1
                MyTextureFileNames(i) = ExtMaterial(i).TextureFilename
            Next
            Return MyTextureFileNames
        End If
    End Function

    ' Return the Index buffer format in Direct3D9 terms
    Public Function IndexBufferD3D9Format() As Format
        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound

            Console.WriteLine("XFileReader.IndexBufferD3D9Format: No data found.")

            ' Nothing converts to the enum's zero value, which callers receive when no file is
            ' loaded.
            Return Nothing
        Else
            Return IndexBufferInfo.Format
        End If
    End Function
    ' Return the Index buffer format in DXGI terms
    Public Function IndexBufferDXGIFormat() As DXGI.Format
        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound

            Console.WriteLine("XFileReader.IndexBufferDXGIFormat: No data found.")

            Return Nothing
        Else
            ' Translates the stored D3D9 index format: Index16 gives R16_UInt and Index32 gives
            ' R32_UInt; any other format falls through to the enum's zero value.
            If IndexBufferInfo.Format = Format.Index16 Then
                Return DXGI.Format.R16_UInt
            ElseIf IndexBufferInfo.Format = Format.Index32 Then
                Return DXGI.Format.R32_UInt
            Else
                ' reserve this, a different format may introduce
                Return Nothing
            End If
        End If
    End Function

    ' Return the Index buffer as a byte array
    Public Function IndexBufferToByteArray() As Byte()
        _LastError = EngineResultType.EngineResult.OK

        ' Four zero bytes returned on invalid data or a read error so callers always get a
        ' non-Nothing array.
        Dim Error4Byte(3) As Byte

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound

            Console.WriteLine("XFileReader.IndexBufferToByteArray: No data found.")

            Return Error4Byte
        Else
            Dim count As Integer
            ' Size is three indices per triangle times the index width; for example 100 faces in
            ' Index16 give 100 * 3 * 2 = 600 bytes, and in Index32 give 1200 bytes.
            If _D3D9Mesh.IndexBuffer.Description.Format = Format.Index16 Then
                count = _D3D9Mesh.FaceCount * 3 * 2
            ElseIf _D3D9Mesh.IndexBuffer.Description.Format = Format.Index32 Then
                count = _D3D9Mesh.FaceCount * 3 * 4
            End If
            ' If the format is neither width, count stays 0 and the array is empty, so the read
            ' below copies nothing.
            Dim returnme(count - 1) As Byte

            Dim ds As DataStream = Nothing

            Try
                ' Read from the Index buffer
                ds = _D3D9Mesh.LockIndexBuffer(0)

                ' Reads from the start of the locked buffer; the stream is disposed and the buffer
                ' unlocked in Finally on every path, including the early Return from Catch.
                ds.Position = 0
                ds.Read(returnme, 0, count)

                ds.Close()
            Catch ex As Exception
                Console.WriteLine("XFileReader.IndexBufferToByteArray: Error: " & ex.ToString())
                Return Error4Byte
            Finally
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If

                _D3D9Mesh.UnlockIndexBuffer()
            End Try

            Return returnme
        End If
    End Function

    ' Return the Vertex buffer as a byte array
    Public Function VertexBufferToByteArray() As Byte()
        _LastError = EngineResultType.EngineResult.OK

        ' Sized to one vertex stride, so an empty result here is BytesPerVertex zero bytes rather
        ' than four.
        Dim Error4Byte(MeshInfo.BytesPerVertex - 1) As Byte

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound

            Console.WriteLine("XFileReader.VertexBufferToByteArray: No data found.")

            Return Error4Byte
        Else
            Dim size As Integer
            ' Total bytes are vertex count times stride; for example 24 vertices of 32 bytes give
            ' 768 bytes, read in one call.
            size = MeshInfo.VertexCount * MeshInfo.BytesPerVertex
            Dim returnme(size - 1) As Byte

            Dim ds As DataStream = Nothing

            Try
                ' Read from the Vertex buffer
                ds = _D3D9Mesh.LockVertexBuffer(0)

                ds.Position = 0
                ds.Read(returnme, 0, size)

                ds.Close()
            Catch ex As Exception
                Console.WriteLine("XFileReader.VertexBufferToByteArray: Error: " & ex.ToString())
                Return Error4Byte
            Finally
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If

                ' Unlock must pair with the lock above even when reading fails, so it sits in
                ' Finally.
                _D3D9Mesh.UnlockVertexBuffer()
            End Try

            Return returnme
        End If
    End Function


#End Region


#Region "Friend Functions to be invoked by XFileParser class"


    ' Opens the X-file
    Protected Sub ReadXFile(ByVal source As String)
        ' Reads one .x file into the mesh and all protected description arrays; must precede
        ' CreateRawData, CreateCompactData and the getters, which all test _IsValid.
        Dim FileMetaInfo As FileInfo

        _LastError = EngineResultType.EngineResult.OK

        FileMetaInfo = New FileInfo(source)

        ' Check to see if the X-file exists.
        If FileMetaInfo.Exists = False Then
            ' Returns before any state is reset, so a previously loaded file keeps its name, mesh
            ' and valid flag when the new path does not exist.
            _LastError = EngineResultType.EngineResult.FileNotFound

            Return
        End If

        _XFileName = source
        _XFileSize = FileMetaInfo.Length
        _XFileDate = FileMetaInfo.LastWriteTime

        ' File was opened, assume that it isn't valid yet.
        _IsValid = False

        ' No raw data yet.
        _RawData = False
        ' Both derived-data flags are cleared so raw and compact data from an earlier file are not
        ' reported for this one.
        _CompactData = False

        ' Reset metrics
        _Metrics = New ModelMetrics

        ' Open for read at Direct3D9 level
        Try
            ' Create a mesh based on contents of the X-file
            _D3D9Mesh = Mesh.FromFile(_D3D9Device, _XFileName, MeshFlags.SystemMemory)
        Catch ex As Exception
            ' A failed load leaves _IsValid False, which makes every getter and creator refuse to
            ' run until a later load succeeds.
            _LastError = EngineResultType.EngineResult.Exception

            Console.WriteLine("XFileReader.New: Error: " & ex.ToString())

            Return
        End Try

        ' Mesh Description, Table 4.1
        MeshInfo.FaceCount = _D3D9Mesh.FaceCount
        ' These counts set the sizes every later reader allocates: RawPosition has VertexCount
        ' entries and RawIndex FaceCount * 3.
        MeshInfo.VertexCount = _D3D9Mesh.VertexCount
        MeshInfo.BytesPerVertex = _D3D9Mesh.BytesPerVertex
        MeshInfo.VertexFormat = _D3D9Mesh.VertexFormat

        ' Vertex Buffer Descriptor
        VertexBufferInfo.Format = _D3D9Mesh.VertexBuffer.Description.Format
        VertexBufferInfo.Type = _D3D9Mesh.VertexBuffer.Description.Type
        VertexBufferInfo.Usage = _D3D9Mesh.VertexBuffer.Description.Usage
        VertexBufferInfo.Pool = _D3D9Mesh.VertexBuffer.Description.Pool
        ' The description reports the size as a signed value; it is stored unsigned to match the
        ' structure field.
        VertexBufferInfo.Size = CUInt(_D3D9Mesh.VertexBuffer.Description.SizeInBytes)
        VertexBufferInfo.FVF = _D3D9Mesh.VertexBuffer.Description.FVF

        ' Retrieve the vertex buffer declarations or input element description that define the format of the vertex data
        ' Vertex buffer VertexElement[] 9 and InputElement[] 10
        Dim MyDeclarations As VertexElement() = _D3D9Mesh.GetDeclaration
        ' When the mesh returns no declaration, both declaration arrays keep their previous
        ' contents.
        If MyDeclarations IsNot Nothing Then

            ' The last element returned is the declaration end marker, so it is skipped; a
            ' declaration of 4 entries gives arrays with indices 0 to 2.
            ReDim Declaration9(MyDeclarations.Length - 2)
            ReDim Declaration10(MyDeclarations.Length - 2)

            ' The last array item is the declaration end item.
            For i As Integer = 0 To MyDeclarations.Length - 2

                ' D3D9
                Declaration9(i).Stream = CUShort(MyDeclarations(i).Stream)
                ' Stream and offset are narrowed to 16 bits as in the native D3D9 vertex element.
                Declaration9(i).Offset = CUShort(MyDeclarations(i).Offset)
                Declaration9(i).Type = MyDeclarations(i).Type
                Declaration9(i).Method = MyDeclarations(i).Method
                Declaration9(i).Usage = MyDeclarations(i).Usage
                Declaration9(i).UsageIndex = MyDeclarations(i).UsageIndex

                ' D3D10
                Declaration10(i).SemanticName = ConvertToSemanticName(MyDeclarations(i).Usage)
                ' The D3D9 usage index becomes the semantic index, so texture coordinate set 1
                ' becomes TEXCOORD with index 1.
                Declaration10(i).SemanticIndex = MyDeclarations(i).UsageIndex
                Declaration10(i).AlignedByteOffset = MyDeclarations(i).Offset
                Declaration10(i).Slot = MyDeclarations(i).Stream
                ' Every element is treated as per-vertex data, so the instance step rate is 0.
                Declaration10(i).Classification = SlimDX.Direct3D10.InputClassification.PerVertexData
                Declaration10(i).InstanceDataStepRate = 0

                ' This function expects a 9 value in MyDeclarations(i).Type and returns a 10 value
                Declaration10(i).Format = ConvertToDxgiFormat(MyDeclarations(i).Type)
            Next

        Else
        End If

        ' Index Buffer Descriptor
        IndexBufferInfo.Format = _D3D9Mesh.IndexBuffer.Description.Format
        IndexBufferInfo.Type = _D3D9Mesh.IndexBuffer.Description.Type
        IndexBufferInfo.Usage = _D3D9Mesh.IndexBuffer.Description.Usage
        IndexBufferInfo.Pool = _D3D9Mesh.IndexBuffer.Description.Pool
        ' Recorded for the report; the byte readers check the live index buffer description
        ' instead of this copy.
        IndexBufferInfo.Size = CUInt(_D3D9Mesh.IndexBuffer.Description.SizeInBytes)

        ' Read the D3DXMESHATTRIBUTE array identifying the properties of each attribute. 
        ' The D3DXMESHATTRIBUTE structure is defined as: Lock, scan through the subsets upto n and select appropriate index buffer and attribute buffer.
        ' Create an attribute range, initialize it, use the subset range like batch size or to select and order (translucent last) and loop through the face count
        Dim MyAttributeTable As SlimDX.Direct3D9.AttributeRange() = _D3D9Mesh.GetAttributeTable()
        ' Each entry maps an attribute id to a run of faces and the vertex range those faces use.
        If MyAttributeTable IsNot Nothing Then

            ReDim AttribRange(MyAttributeTable.Length - 1)
            For i As Integer = 0 To MyAttributeTable.Length - 1

                ' Fill
                AttribRange(i).AttribId = MyAttributeTable(i).AttribId
                AttribRange(i).FaceStart = MyAttributeTable(i).FaceStart
                AttribRange(i).FaceCount = MyAttributeTable(i).FaceCount
                AttribRange(i).VertexStart = MyAttributeTable(i).VertexStart
                AttribRange(i).VertexCount = MyAttributeTable(i).VertexCount

            Next
        Else

            ' Format the attributes in the vertex buffers as if they came from a X-file
            ' D3D expects at least one meshsubset if no material or texture was set with X-file data

            ReDim AttribRange(0)

            ' The fallback covers every face and vertex under attribute id 0, so a mesh without a
            ' table still yields one drawable subset.
            AttribRange(0).AttribId = 0
            AttribRange(0).FaceStart = 0
            AttribRange(0).FaceCount = _D3D9Mesh.FaceCount
            AttribRange(0).VertexStart = 0
            AttribRange(0).VertexCount = _D3D9Mesh.VertexCount

        End If

        ' Read the effect instances and the material data
        ' This is an array containing effect parameters for all shader variables referenced in attribute groups. 
        ' This call provides access to the effect instances for an ID3DXMesh object.
        Dim MyEffects As SlimDX.Direct3D9.EffectInstance() = _D3D9Mesh.GetEffects()
        If MyEffects IsNot Nothing Then
            For i As Integer = 0 To MyEffects.Length - 1

            Next
        End If


        ' Provides access to the of material properties (color or texture) for the mesh.
        ' Material Description (9, not exactly)
        Dim MyExtendedMaterials As SlimDX.Direct3D9.ExtendedMaterial() = _D3D9Mesh.GetMaterials()
        ' Material order follows attribute id order, so material i belongs to the faces whose
        ' attribute id is i.
        If MyExtendedMaterials IsNot Nothing Then
            ReDim ExtMaterial(MyExtendedMaterials.Length - 1)
            For i As Integer = 0 To MyExtendedMaterials.Length - 1

                ' Assume that no textures are mixed with standard materials
                ExtMaterial(i).Ambient = MyExtendedMaterials(i).MaterialD3D.Ambient
                ExtMaterial(i).Diffuse = MyExtendedMaterials(i).MaterialD3D.Diffuse
                ExtMaterial(i).Specular = MyExtendedMaterials(i).MaterialD3D.Specular
                ExtMaterial(i).Emissive = MyExtendedMaterials(i).MaterialD3D.Emissive
                ExtMaterial(i).Power = MyExtendedMaterials(i).MaterialD3D.Power
                ExtMaterial(i).TextureFilename = MyExtendedMaterials(i).TextureFileName
            Next
        Else
            ' Provide some (this may overwrite a default white material a user has set)
            ReDim ExtMaterial(0)
            ' New Color4 gives all components zero, so the fallback material is black and fully
            ' transparent with a power of 1.
            ExtMaterial(0).Ambient = New Color4
            ExtMaterial(0).Diffuse = New Color4
            ExtMaterial(0).Specular = New Color4
            ExtMaterial(0).Emissive = New Color4
            ExtMaterial(0).Power = 1.0


            ExtMaterial(0).TextureFilename = ""
        End If


        ' Internally read the data
        _IsValid = True
    End Sub

    ' Creates raw data structure
    Protected Sub CreateRawData(Optional ByVal positionOnly As Boolean = False)
        ' Requires a successful ReadXFile; positionOnly picks the cheaper reader that decodes only
        ' positions, otherwise normals and UVs are read too when declared.
        _LastError = EngineResultType.EngineResult.OK
        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound

            Console.WriteLine("XFileReader.GetRawData: No valid data found.")

            Return
        End If

        ' Read raw data from vertex and Index buffers
        If Not ReadIndexBuffer() Then
            Return
        End If

        If positionOnly Then
            _RawData = ReadVertexBufferPosition()
        Else
            _RawData = ReadVertexBuffer()
        End If

        ' Dimensions and centre are derived only when the vertex reader succeeded, since only then
        ' were the minimum and maximum updated.
        If CBool(_RawData) Then
            ' Metrics
            _Metrics.DimX = System.Math.Abs(_Metrics.MinX - _Metrics.MaxX)
            _Metrics.DimY = System.Math.Abs(_Metrics.MinY - _Metrics.MaxY)
            _Metrics.DimZ = System.Math.Abs(_Metrics.MinZ - _Metrics.MaxZ)
            _Metrics.OffX = (_Metrics.MinX + _Metrics.MaxX) / 2
            _Metrics.OffY = (_Metrics.MinY + _Metrics.MaxY) / 2
            _Metrics.OffZ = (_Metrics.MinZ + _Metrics.MaxZ) / 2
        End If

    End Sub

    ' Creates compact data structure
    Protected Sub CreateCompactData()
        ' Both the loaded mesh and decoded raw data are required, because compaction indexes
        ' RawPosition through RawIndex.
        If Not _IsValid Or _RawData = False Then
            _LastError = EngineResultType.EngineResult.NoDataFound

            Console.WriteLine("XFileReader.CreateCompactData: No raw data found.")

            Return
        End If


        ' Create a vertex and Index buffer out of a collection of objects, 
        ' off loads runtime structure from won to user.
        CompactIndex = New List(Of Integer)
        ' The lists are recreated on each call so repeated compaction does not append to earlier
        ' results.
        CompactVertex = New List(Of Vector3)
        CompactSubset = New List(Of XFileAttributeRange)

        ' Paste unique vertex positions and indices from the 
        ' vertex and Index buffers to the compact list
        CompactBuffers()

    End Sub


#End Region


#Region "Procteced Functions"


    ' File details
    Protected Function FileDescription() As String
        ' Needs a successful ReadXFile first: the For Each loops below walk the declaration,
        ' attribute and material arrays, which are Nothing on a fresh instance.
        Dim sb As New StringBuilder
        Dim line As String

        line = "============================================================"
        sb.AppendLine(line)
        sb.AppendLine("")

        sb.AppendLine("File name:      " & System.IO.Path.GetFileName(_XFileName))
        sb.AppendLine("File size:      " & _XFileSize.ToString)
        sb.AppendLine("File date:      " & _XFileDate.ToShortDateString())
        sb.AppendLine("File time:      " & _XFileDate.ToShortTimeString())
        sb.AppendLine("")

        sb.AppendLine(line)
        sb.AppendLine("Mesh Description")
        sb.AppendLine(line)
        sb.AppendLine("")
        sb.AppendLine("FaceCount:      " & MeshInfo.FaceCount.ToString)
        sb.AppendLine("VertexCount:    " & MeshInfo.VertexCount.ToString)
        sb.AppendLine("BytesPerVertex: " & MeshInfo.BytesPerVertex.ToString)
        sb.AppendLine("VertexFormat:   " & MeshInfo.VertexFormat.ToString)
        sb.AppendLine("")

        sb.AppendLine(line)
        sb.AppendLine("Vertex Buffer Description")
        sb.AppendLine(line)
        sb.AppendLine("")
        sb.AppendLine("Format: " & VertexBufferInfo.Format.ToString)
        sb.AppendLine("Type:   " & VertexBufferInfo.Type.ToString)
        sb.AppendLine("Usage:  " & VertexBufferInfo.Usage.ToString)
        sb.AppendLine("Pool:   " & VertexBufferInfo.Pool.ToString)
        sb.AppendLine("Size:   " & VertexBufferInfo.Size.ToString)
        sb.AppendLine("FVF:    " & VertexBufferInfo.FVF.ToString)
        sb.AppendLine("")

        sb.AppendLine(line)
        sb.AppendLine("Vertex Buffer Declarations (Direct3D 9)")
        sb.AppendLine(line)
        sb.AppendLine("")
        For Each dec As XFileVertexElement9 In Declaration9
            sb.AppendLine("VertexElement( Stream:     " & dec.Stream.ToString)
            sb.AppendLine("               Offset:     " & dec.Offset.ToString)
            sb.AppendLine("               Type:       " & dec.Type.ToString)
            sb.AppendLine("               Method:     " & dec.Method.ToString)
            sb.AppendLine("               Usage:      " & dec.Usage.ToString)
            sb.AppendLine("               UsageIndex: " & dec.UsageIndex.ToString)
            sb.AppendLine(")")
        Next
        sb.AppendLine("")

        sb.AppendLine(line)
        sb.AppendLine("Vertex Buffer Declarations (Direct3D 10)")
        sb.AppendLine(line)
        sb.AppendLine("")
        For Each dec As XFileInputElement10 In Declaration10
            sb.AppendLine("InputElement( SemanticName:         " & dec.SemanticName)
            sb.AppendLine("              SemanticIndex:        " & dec.SemanticIndex.ToString)
            sb.AppendLine("              AlignedByteOffset:    " & dec.AlignedByteOffset.ToString)
            sb.AppendLine("              Slot:                 " & dec.Slot.ToString)
            sb.AppendLine("              Classification:       " & dec.Classification.ToString)
            sb.AppendLine("              InstanceDataStepRate: " & dec.InstanceDataStepRate.ToString)
            sb.AppendLine("              Format:               " & dec.Format.ToString)
            sb.AppendLine(")")
        Next
        sb.AppendLine("")

        sb.AppendLine(line)
        sb.AppendLine("Index Buffer Description")
        sb.AppendLine(line)
        sb.AppendLine("")
        sb.AppendLine("Format: " & IndexBufferInfo.Format.ToString)
        sb.AppendLine("Type:   " & IndexBufferInfo.Type.ToString)
        sb.AppendLine("Usage:  " & IndexBufferInfo.Usage.ToString)
        sb.AppendLine("Pool:   " & IndexBufferInfo.Pool.ToString)
        sb.AppendLine("Size:   " & IndexBufferInfo.Size.ToString)
        sb.AppendLine("")

        sb.AppendLine(line)
        sb.AppendLine("Attribute Range Table")
        sb.AppendLine(line)
        sb.AppendLine("")
        For Each atr As XFileAttributeRange In AttribRange
            sb.AppendLine("AttribId:     " & atr.AttribId.ToString)
            sb.AppendLine("FaceStart:    " & atr.FaceStart.ToString)
            sb.AppendLine("FaceCount:    " & atr.FaceCount.ToString)
            sb.AppendLine("VertexStart:  " & atr.VertexStart.ToString)
            sb.AppendLine("VertexCount:  " & atr.VertexCount.ToString)
            sb.AppendLine("")
        Next

        sb.AppendLine(line)
        sb.AppendLine("Materials")
        sb.AppendLine(line)
        sb.AppendLine("")
        For Each mat As XFileMaterial In ExtMaterial
            sb.AppendLine("Ambient:  " & mat.Ambient.ToString)
            sb.AppendLine("Diffuse:  " & mat.Diffuse.ToString)
            sb.AppendLine("Specular: " & mat.Specular.ToString)
            sb.AppendLine("Emissive: " & mat.Emissive.ToString)
            sb.AppendLine("Power:    " & mat.Power.ToString)
            sb.AppendLine("Texture:  " & mat.TextureFilename)
            sb.AppendLine("")
        Next

        ' Metrics are printed only once CreateRawData has filled them; before that they hold
        ' whatever the new ModelMetrics started with.
        If _RawData = True Then

            ' Metrics
            sb.AppendLine(line)
            sb.AppendLine("Model Metrics")
            sb.AppendLine(line)
            sb.AppendLine("")
            sb.AppendLine("Minimum X:    " & _Metrics.MinX.ToString)
            sb.AppendLine("Minimum Y:    " & _Metrics.MinY.ToString)
            sb.AppendLine("Minimum Z:    " & _Metrics.MinZ.ToString)
            sb.AppendLine("")
            sb.AppendLine("Maximum X:    " & _Metrics.MaxX.ToString)
            sb.AppendLine("Maximum Y:    " & _Metrics.MaxY.ToString)
            sb.AppendLine("Maximum Z:    " & _Metrics.MaxZ.ToString)
            sb.AppendLine("")
            sb.AppendLine("Dimension X:  " & _Metrics.DimX.ToString)
            sb.AppendLine("Dimension Y:  " & _Metrics.DimY.ToString)
            sb.AppendLine("Dimension Z:  " & _Metrics.DimZ.ToString)
            sb.AppendLine("")
            sb.AppendLine("Offset X:     " & _Metrics.OffX.ToString)
            sb.AppendLine("Offset Y:     " & _Metrics.OffY.ToString)
            sb.AppendLine("Offset Z:     " & _Metrics.OffZ.ToString)
            sb.AppendLine("")

        End If

        If _RawData = True Then
            sb.AppendLine(line)
            sb.AppendLine("Raw Buffers")
            sb.AppendLine(line)
            sb.AppendLine("")
            ' Normal and UV arrays may be absent even with raw data, since
            ' ReadVertexBufferPosition and ReadVertexBuffer only allocate what the declaration
            ' provides.
            If RawIndex IsNot Nothing Then
                sb.AppendLine("Index count:    " & RawIndex.Length.ToString)
            Else
                sb.AppendLine("Index count:    n/a")
            End If
            If RawPosition IsNot Nothing Then
                sb.AppendLine("Position count: " & RawPosition.Length.ToString)
            Else
                sb.AppendLine("Position count: n/a")
            End If
            If RawNormal IsNot Nothing Then
                sb.AppendLine("Normal count:   " & RawNormal.Length.ToString)
            Else
                sb.AppendLine("Normal count:   n/a")
            End If
            If RawUV IsNot Nothing Then
                sb.AppendLine("UV count:       " & RawUV.Length.ToString)
            Else
                sb.AppendLine("UV count:       n/a")
            End If
            sb.AppendLine("")

        End If

        ' Compact counts appear only after CompactBuffers completed.
        If _CompactData Then
            sb.AppendLine(line)
            sb.AppendLine("Compacted VertexBuffer")
            sb.AppendLine(line)
            sb.AppendLine("")
            If CompactIndex IsNot Nothing Then
                sb.AppendLine("Index count:    " & CompactIndex.Count.ToString)
            Else
                sb.AppendLine("Index count:    n/a")
            End If
            If CompactVertex IsNot Nothing Then
                sb.AppendLine("Vertex count:   " & CompactVertex.Count.ToString)
            Else
                sb.AppendLine("Vertex count:   n/a")
            End If
            sb.AppendLine("")

        End If

        sb.AppendLine(line)
        Return sb.ToString()
    End Function


    ' Return the Vertex buffer as a byte array holding only the elements named in the filter
    Protected Function VertexBufferToFilteredByteArray(ByVal filter As String()) As Byte()
        ' Builds a tightly packed vertex stream holding only the elements whose semantic names
        ' appear in filter, in filter order; it relies on Declaration10 listing elements in
        ' ascending offset order within one vertex.
        Dim StartOffset(Declaration10.Length - 1) As Integer
        Dim EndOffset() As Object
        Dim FilteredBytes As List(Of Byte)
        Dim ArrayBytes() As Byte
        Dim ds As DataStream

        ' First byte of each element
        Dim i As Integer
        For i = 0 To Declaration10.Length - 1
            StartOffset(i) = Declaration10(i).AlignedByteOffset
        Next

        ' Last byte of each element
        ReDim EndOffset(Declaration10.Length - 1)
        ' Each element ends one byte before the next one starts; offsets 0, 12 and 24 in a 32-byte
        ' vertex give end offsets 11, 23 and 31.
        For k As Integer = 1 To Declaration10.Length - 1
            EndOffset(k - 1) = Declaration10(k).AlignedByteOffset - 1
        Next
        ' The last element runs to the end of the stride, so any padding after it is included with
        ' it.
        EndOffset(Declaration10.Length - 1) = MeshInfo.BytesPerVertex - 1

        FilteredBytes = New List(Of Byte)
        ReDim ArrayBytes(MeshInfo.BytesPerVertex - 1)
        ds = Nothing

        Try
            ds = _D3D9Mesh.LockVertexBuffer(0)

            ds.Position = 0
            Dim filterIndex, elementIndex, byteIndex As Integer
            For j As Integer = 0 To MeshInfo.VertexCount - 1
                ' Each read takes exactly one vertex, so the stream position stays aligned to
                ' vertex boundaries.
                ds.Read(ArrayBytes, 0, MeshInfo.BytesPerVertex)

                For filterIndex = 0 To filter.Length - 1
                    For elementIndex = 0 To Declaration10.Length - 1
                        ' Names are compared exactly, so filters must use the upper-case names
                        ' from ConvertToSemanticName; only the first element with a matching name
                        ' is copied, and a filter of POSITION and TEXCOORD on the layout above
                        ' gives 12 + 8 = 20 bytes per vertex.
                        If Declaration10(elementIndex).SemanticName = filter(filterIndex) Then
                            For byteIndex = StartOffset(elementIndex) To CInt(EndOffset(elementIndex))
                                FilteredBytes.Add(ArrayBytes(byteIndex))
                            Next
                            Exit For
                        End If
                    Next
                Next
            Next

            ds.Close()
        Catch ex As Exception
            Console.WriteLine("XFileReader.VertexBufferToFilteredByteArray: Error: " & ex.ToString())
            ' Unlike the other byte readers this returns Nothing on error, after Finally has
            ' unlocked the buffer.
            Return Nothing
        Finally
            If ds IsNot Nothing Then
                ds.Dispose()
            End If

            _D3D9Mesh.UnlockVertexBuffer()
        End Try

        Return FilteredBytes.ToArray()
    End Function


    ' Read index buffer data and convert to 32-bit integers
    Private Function ReadIndexBuffer() As Boolean
        ' Three indices per face; the reader treats the index buffer as a triangle list.
        Dim NumIndices As Integer = _D3D9Mesh.FaceCount * 3

        ReDim RawIndex(NumIndices - 1)

        ' Both branches widen each index to a 32-bit Integer so later code need not care about the
        ' stored width.
        If _D3D9Mesh.IndexBuffer.Description.Format = Format.Index16 Then
            Using MyDataStream As DataStream = _D3D9Mesh.LockIndexBuffer(0)
                For i As Integer = 0 To NumIndices - 1
                    RawIndex(i) = MyDataStream.Read(Of System.UInt16)()
                Next
            End Using

            ' The Using block disposes the stream before the unlock, and no Try surrounds it, so a
            ' read error propagates to the caller of CreateRawData.
            _D3D9Mesh.UnlockIndexBuffer()

            Return True
        ElseIf _D3D9Mesh.IndexBuffer.Description.Format = Format.Index32 Then
            Using MyDataStream As DataStream = _D3D9Mesh.LockIndexBuffer(0)
                For i As Integer = 0 To NumIndices - 1
                    ' CInt raises an overflow for an unsigned index above Integer.MaxValue.
                    RawIndex(i) = CInt(MyDataStream.Read(Of System.UInt32)())
                Next
            End Using

            _D3D9Mesh.UnlockIndexBuffer()

            Return True
        Else
            ' Unknown format
            Return False
        End If
    End Function

    ' Read vertex buffer data based on the declaration (X-file dependent)
    Private Function ReadVertexBufferPosition() As Boolean
        Dim IsValidPosition As Boolean = False
        Dim PositionOffsetByte, PositionOffsetNextByte, PositionNextNextByte As Integer
        Dim ArrayBytes() As Byte
        Dim tempPosition As Vector3

        ' Copy raw vertex position data from vertexbuffer
        For i As Integer = 0 To Declaration9.Length - 1
            ' If several Float3 position elements are declared, the last one found sets the
            ' offsets used.
            Select Case Declaration9(i).Usage
                Case DeclarationUsage.Position
                    If Declaration9(i).Type = DeclarationType.Float3 Then
                        ' Position data
                        IsValidPosition = True
                        PositionOffsetByte = Declaration9(i).Offset
                        ' The three components are consecutive 4-byte singles starting at the
                        ' element offset.
                        PositionOffsetNextByte = PositionOffsetByte + 4
                        PositionNextNextByte = PositionOffsetByte + 8
                    End If

            End Select
        Next

        ' Without a Float3 position element nothing is decoded and _RawData becomes False in
        ' CreateRawData.
        If Not IsValidPosition Then
            _LastError = EngineResultType.EngineResult.NoOrInvalidData

            Console.WriteLine("XFileReader.ReadVertexBufferPosition: No or invalid position data.")

            Return False
        End If

        ReDim RawPosition(MeshInfo.VertexCount - 1)
        ReDim ArrayBytes(MeshInfo.BytesPerVertex - 1)

        ' Read the data
        Dim ds As DataStream = Nothing

        Try
            ds = _D3D9Mesh.LockVertexBuffer(0)

            ds.Position = 0
            For j As Integer = 0 To MeshInfo.VertexCount - 1
                ' ArrayBytes is reused for every vertex; positions are sliced from it at the
                ' offsets found above.
                ds.Read(ArrayBytes, 0, MeshInfo.BytesPerVertex)

                ' BitConverter reads the bytes in the host byte order, which matches a buffer
                ' written on the same machine.
                tempPosition.X = BitConverter.ToSingle(ArrayBytes, PositionOffsetByte)
                tempPosition.Y = BitConverter.ToSingle(ArrayBytes, PositionOffsetNextByte)
                tempPosition.Z = BitConverter.ToSingle(ArrayBytes, PositionNextNextByte)
                ' Vector3 is a structure, so storing it copies the value and tempPosition can be
                ' reused for the next vertex.
                RawPosition(j) = tempPosition

                ' Metrics
                If tempPosition.X < _Metrics.MinX Then
                    _Metrics.MinX = tempPosition.X
                End If
                If tempPosition.X > _Metrics.MaxX Then
                    _Metrics.MaxX = tempPosition.X
                End If
                If tempPosition.Y < _Metrics.MinY Then
                    _Metrics.MinY = tempPosition.Y
                End If
                If tempPosition.Y > _Metrics.MaxY Then
                    _Metrics.MaxY = tempPosition.Y
                End If
                If tempPosition.Z < _Metrics.MinZ Then
                    _Metrics.MinZ = tempPosition.Z
                End If
                If tempPosition.Z > _Metrics.MaxZ Then
                    _Metrics.MaxZ = tempPosition.Z
                End If

            Next

            ds.Close()
            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.Exception

            Console.WriteLine("XFileReader.ReadVertexBufferPosition: Error: " & ex.ToString())

            Return False
        Finally
            If ds IsNot Nothing Then
                ds.Dispose()
            End If

            _D3D9Mesh.UnlockVertexBuffer()
        End Try
    End Function

    ' Read vertex buffer data based on the declaration (X-file dependent)
    Private Function ReadVertexBuffer() As Boolean
        Dim PositionOffsetByte, PositionOffsetNextByte, PositionNextNextByte As Integer
        Dim NormalOffsetByte, NormalOffsetNextByte, NormalNextNextByte As Integer
        Dim UVOffsetByte, UVOffsetNextByte As Integer
        ' Bit flags for what the declaration supplies: 1 for a Float3 position, 2 for a Float3
        ' normal and 4 for a Float2 texture coordinate set 0.
        Dim nextBytes As Integer = 0
        Dim ArrayBytes() As Byte
        Dim tempPosition As Vector3
        Dim tempNormal As Vector3
        Dim tempUV As Vector2

        ' Copy raw vertex data from vertexbuffer
        For i As Integer = 0 To Declaration9.Length - 1
            Select Case Declaration9(i).Usage
                Case DeclarationUsage.Position
                    If Declaration9(i).Type = DeclarationType.Float3 Then
                        nextBytes += 1
                        PositionOffsetByte = Declaration9(i).Offset
                        PositionOffsetNextByte = PositionOffsetByte + 4
                        PositionNextNextByte = PositionOffsetByte + 8
                    End If
                Case DeclarationUsage.Normal
                    If Declaration9(i).Type = DeclarationType.Float3 Then
                        nextBytes += 2
                        NormalOffsetByte = Declaration9(i).Offset
                        NormalOffsetNextByte = NormalOffsetByte + 4
                        NormalNextNextByte = NormalOffsetByte + 8
                    End If
                Case DeclarationUsage.TextureCoordinate
                    ' Only the first texture coordinate set is decoded; further sets are left out
                    ' of RawUV.
                    If Declaration9(i).UsageIndex = 0 Then
                        If Declaration9(i).Type = DeclarationType.Float2 Then
                            nextBytes += 4
                            UVOffsetByte = Declaration9(i).Offset
                            UVOffsetNextByte = UVOffsetByte + 4
                        End If
                    End If
            End Select
        Next

        ' Position is mandatory: a declaration with position and UV gives 1 + 4 = 5, so bit 1 is
        ' set and RawUV is allocated while RawNormal is not.
        If (nextBytes And 1) Then
            ReDim RawPosition(MeshInfo.VertexCount - 1)
        Else
            _LastError = EngineResultType.EngineResult.NoOrInvalidData

            Console.WriteLine("XFileReader.ReadVertexBuffer: No or invalid position data.")

            Return False
        End If
        If (nextBytes And 2) Then
            ReDim RawNormal(MeshInfo.VertexCount - 1)
        End If
        If (nextBytes And 4) Then
            ReDim RawUV(MeshInfo.VertexCount - 1)
        End If

        ReDim ArrayBytes(MeshInfo.BytesPerVertex - 1)

        Dim ds As DataStream = Nothing

        ' Read the data
        Try
            ds = _D3D9Mesh.LockVertexBuffer(0)

            ds.Position = 0
            For j As Integer = 0 To MeshInfo.VertexCount - 1
                ds.Read(ArrayBytes, 0, MeshInfo.BytesPerVertex)

                'Position
                tempPosition.X = BitConverter.ToSingle(ArrayBytes, PositionOffsetByte)
                tempPosition.Y = BitConverter.ToSingle(ArrayBytes, PositionOffsetNextByte)
                tempPosition.Z = BitConverter.ToSingle(ArrayBytes, PositionNextNextByte)
                RawPosition(j) = tempPosition

                ' Metrics
                If tempPosition.X < _Metrics.MinX Then
                    _Metrics.MinX = tempPosition.X
                End If
                If tempPosition.X > _Metrics.MaxX Then
                    _Metrics.MaxX = tempPosition.X
                End If
                If tempPosition.Y < _Metrics.MinY Then
                    _Metrics.MinY = tempPosition.Y
                End If
                If tempPosition.Y > _Metrics.MaxY Then
                    _Metrics.MaxY = tempPosition.Y
                End If
                If tempPosition.Z < _Metrics.MinZ Then
                    _Metrics.MinZ = tempPosition.Z
                End If
                If tempPosition.Z > _Metrics.MaxZ Then
                    _Metrics.MaxZ = tempPosition.Z
                End If

                'Normal
                If (nextBytes And 2) Then
                    ' Normals are read from the same vertex bytes at their own offset and skipped
                    ' entirely when bit 2 is clear.
                    tempNormal.X = BitConverter.ToSingle(ArrayBytes, NormalOffsetByte)
                    tempNormal.Y = BitConverter.ToSingle(ArrayBytes, NormalOffsetNextByte)
                    tempNormal.Z = BitConverter.ToSingle(ArrayBytes, NormalNextNextByte)
                    RawNormal(j) = tempNormal
                End If

                'Texture uv
                If (nextBytes And 4) Then
                    ' UV reads only two singles, U from the element offset and V four bytes later.
                    tempUV.X = BitConverter.ToSingle(ArrayBytes, UVOffsetByte)
                    tempUV.Y = BitConverter.ToSingle(ArrayBytes, UVOffsetNextByte)
                    RawUV(j) = tempUV
                End If
            Next

            ds.Close()
            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.Exception

            Console.WriteLine("XFileReader.ReadVertexBuffer: Error: " & ex.ToString())

            Return False
        Finally
            If ds IsNot Nothing Then
                ds.Dispose()
            End If

            ' Unlocking in Finally keeps the lock and unlock paired even when decoding throws.
            _D3D9Mesh.UnlockVertexBuffer()
        End Try
    End Function


#End Region


#Region "Private Functions"


    ' Create a compacted representation of the vertexbuffer of position
    ' In many cases pure Direct3D data buffer is not good. Non-indexed data wastes memory; for the same reason is Index buffer also used.
    Private Sub CompactBuffers()
        ' Both counters restart so compact indices begin at zero for each full compaction.
        _CurrentVertexCount = 0
        _PreviousVertexCount = 0

        Dim P As XFileAttributeRange
        Dim SubsetStart, SubsetEnd As Integer

        For SetId As Integer = 0 To AttribRange.Length - 1
            P.AttribId = AttribRange(SetId).AttribId
            P.FaceStart = AttribRange(SetId).FaceStart
            P.FaceCount = AttribRange(SetId).FaceCount

            ' Converts the face range to index positions: FaceStart 10 with FaceCount 4 covers
            ' RawIndex entries 30 to 41.
            SubsetStart = AttribRange(SetId).FaceStart * 3
            SubsetEnd = SubsetStart + (AttribRange(SetId).FaceCount * 3) - 1

            ' Marks where this subset's vertices begin, so duplicates are only found within the
            ' same subset and subsets never share compacted vertices.
            _PreviousVertexCount = _CurrentVertexCount

            ' First insert whether it´s needed or not
            CompactVertex.Add(RawPosition(RawIndex(SubsetStart)))
            ' The first vertex of a subset is added without a search, because the search window
            ' for this subset is still empty.
            _CurrentVertexCount += 1

            ' Save the position in the buffer
            Dim Pos As Integer = _CurrentVertexCount - 1
            ' CompactIndex holds absolute positions into CompactVertex, not positions relative to
            ' the subset.
            CompactIndex.Add(Pos)

            ' Save the current Index buffer position
            P.VertexStart = Pos

            ' Walks the remaining indices in order; positions A, B, C, A, C, D yield vertices A,
            ' B, C, D and indices 0, 1, 2, 0, 2, 3.
            For j As Integer = SubsetStart + 1 To SubsetEnd
                Dim v As Vector3 = RawPosition(RawIndex(j))
                CompactIndex.Add(CompactAddVertex(v))
            Next

            ' Counts the vertices this subset added, starting at its first vertex, so VertexStart
            ' plus VertexCount ends at the current total.
            P.VertexCount = _CurrentVertexCount - Pos

            ' Save the added subsets if needed...
            CompactSubset.Add(P)

        Next

        ' Set only after every subset was processed, so CompactDataExists stays False if an index
        ' lookup above throws.
        _CompactData = True
    End Sub

    ' Return a valid vertex to place into the compacted buffer
    ' This prevent duplicate vertices based on the current Index and the computed Index 
    ' created in CreateCompactBuffers. The function evaluates whether a particular 
    ' vertex already exists in the vertex buffer and points to it by returning its Index.
    Private Function CompactAddVertex(ByVal v As Vector3) As Integer
        ' The window covers the vertices added since the current subset began, searched from the
        ' newest backwards; with the previous count 5 and current count 8, positions 7, 6 and 5
        ' are checked.
        Dim searchCount As Integer = _CurrentVertexCount - _PreviousVertexCount

        For i As Integer = 1 To searchCount
            ' Equality compares the three components exactly, so vertices that differ by rounding
            ' are kept as separate entries.
            If CompactVertex(_CurrentVertexCount - i) = v Then
                ' Return previous vertex position
                Return _CurrentVertexCount - i
            End If
        Next

        ' Didn´t find any, add vertex
        CompactVertex.Add(v)
        ' The counter must move with the list so the returned position and later searches stay in
        ' step with CompactVertex.
        _CurrentVertexCount += 1

        ' Return current vertex position
        Return _CurrentVertexCount - 1
    End Function


#End Region


#Region "Private to Direct3D 9 and 10 graphics"


    ' Create a Null reference device
    Private Sub CreateNullReferenceDevice()
        ' The form is never shown; its handle only satisfies the device constructor.
        _D3D9Form = New System.Windows.Forms.Form

        ' A 1x1 windowed back buffer is the smallest setup the device accepts, and a null
        ' reference device cannot render anyway.
        Dim parameters As New PresentParameters()
        With parameters
            .BackBufferCount = 1
            .BackBufferFormat = Format.A8R8G8B8
            .BackBufferHeight = 1
            .BackBufferWidth = 1
            .SwapEffect = SwapEffect.Copy
            .Windowed = True
        End With

        ' The Direct3D object is disposed right after the device is created; the device is kept in
        ' _D3D9Device for mesh loading.
        Using MyDirect3D9 As New Direct3D()
            _D3D9Device = New Device(MyDirect3D9, 0, DeviceType.NullReference, _D3D9Form.Handle, CreateFlags.HardwareVertexProcessing, parameters)
        End Using
    End Sub

    ' Convert the DeclarationUsage to a semantic Name
    Private Function ConvertToSemanticName(ByVal usage As DeclarationUsage) As String
        ' These usages need names that differ from the upper-cased enum name; every other usage
        ' falls through to that rule.
        If usage = DeclarationUsage.TextureCoordinate Then
            Return "TEXCOORD"
        ElseIf usage = DeclarationUsage.PositionTransformed Then
            Return "POSITIONT"
        ElseIf usage = DeclarationUsage.TessellateFactor Then
            Return "TESSFACTOR"
        ElseIf usage = DeclarationUsage.PointSize Then
            Return "PSIZE"
        End If

        ' For example Position becomes POSITION and Normal becomes NORMAL.
        Return usage.ToString.ToUpper
    End Function

    ' Convert the D3D9 DeclarationType to an D3D10 DXGI.Format
    Private Function ConvertToDxgiFormat(ByVal type As SlimDX.Direct3D9.DeclarationType) As DXGI.Format

        ' Maps each D3D9 vertex element type to the DXGI format of the same size and component
        ' layout, so offsets computed for D3D9 stay valid for D3D10.
        Select Case type
            Case DeclarationType.Float1
                Return DXGI.Format.R32_Float
            Case DeclarationType.Float2
                Return DXGI.Format.R32G32_Float
            Case DeclarationType.Float3
                Return DXGI.Format.R32G32B32_Float
            Case DeclarationType.Float4
                Return DXGI.Format.R32G32B32A32_Float
            ' Color and UByte4N both map to four normalised unsigned bytes.
            Case DeclarationType.Color ' 4 bytes
                Return DXGI.Format.R8G8B8A8_UNorm
            Case DeclarationType.UByte4
                Return DXGI.Format.R8G8B8A8_UInt
            Case DeclarationType.Short2
                Return DXGI.Format.R16G16_SInt
            Case DeclarationType.Short4
                Return DXGI.Format.R16G16B16A16_SInt
            Case DeclarationType.UByte4N
                Return DXGI.Format.R8G8B8A8_UNorm
            Case DeclarationType.Short2N
                Return DXGI.Format.R16G16_SNorm
            Case DeclarationType.Short4N
                Return DXGI.Format.R16G16B16A16_SNorm
            Case DeclarationType.UShort2N
                Return DXGI.Format.R16G16_UNorm
            Case DeclarationType.UShort4N
                Return DXGI.Format.R16G16B16A16_UNorm
            Case DeclarationType.UDec3
                Return DXGI.Format.R10G10B10A2_UInt
            Case DeclarationType.Dec3N
                Return DXGI.Format.R10G10B10A2_UNorm
            Case DeclarationType.HalfTwo
                Return DXGI.Format.R16G16_Float
            Case DeclarationType.HalfFour
                Return DXGI.Format.R16G16B16A16_Float
            ' Unlisted types return the enum's zero value, which the Declaration10 entry keeps as
            ' its format.
            Case Else
                Return Nothing
        End Select
    End Function


#End Region


#Region "IDisposable Support"


    ' Used by the Dispose method in row IsDisposable

    ' IsDisposable inherits the method Dispose() and implements IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The disposed flag comes from IsDisposable, so a second Dispose call skips this release.
        If Not Me.disposed Then

            If disposing Then

                'Direct3D9
                If _D3D9Mesh IsNot Nothing Then
                    ' The mesh is released before the device it was created on, then the form that
                    ' supplied the device's window.
                    _D3D9Mesh.Dispose()
                End If
                If _D3D9Device IsNot Nothing Then
                    _D3D9Device.Dispose()
                End If
                If _D3D9Form IsNot Nothing Then
                    _D3D9Form.Dispose()
                End If

            End If

        End If

        ' Tell the parent to release its resources
        MyBase.Dispose(disposing)
    End Sub


#End Region


End Class
