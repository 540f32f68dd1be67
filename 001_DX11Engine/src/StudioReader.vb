Imports System.IO
Imports System.Math
Imports System.Diagnostics.Debug
Imports System.Text
Imports SlimDX
Imports System.Drawing
''' <summary>
''' Base class for 3DS readers; derived classes call Read3DSFile, which fills StudioObjectList,
''' _MaterialList and Metrics. All chunk readers share one BinaryReader and each must leave it at
''' the end of the body it was given.
''' </summary>
Public MustInherit Class StudioReader

#Region "Structures"

    ' Local coordinate system matrix of a mesh
    Private Structure StudioMatrix
        ''' <summary>
        ''' Fields are declared in the order ReadLocalCoordinateSystem fills them from the file.
        ''' </summary>
        Dim M11 As Single
        Dim M21 As Single
        Dim M31 As Single
        Dim M12 As Single
        Dim M22 As Single
        Dim M32 As Single
        Dim M13 As Single
        Dim M23 As Single
        Dim M33 As Single
        Dim M41 As Single
        Dim M42 As Single
        Dim M43 As Single
        Dim M14 As Single
        Dim M24 As Single
        Dim M34 As Single
        Dim M44 As Single
    End Structure

    ''' <summary>
    ''' Parameters of one texture map; a field stays at its default when its sub-chunk is absent.
    ''' </summary>
    Private Structure StudioMap
        Dim Name As String                  ' 3DS: &HA300
        Dim BlurPercent As Single           ' 3DS: &HA353
        Dim VScale As Single                ' 3DS: &HA354
        Dim UScale As Single                ' 3DS: &HA356
        Dim UOffset As Single               ' 3DS: &HA358
        Dim VOffset As Single               ' 3DS: &HA35A
        Dim RotationAngle As Single         ' 3DS: &HA35C
    End Structure

    ''' <summary>
    ''' Filled by ReadMaterial; a color whose chunk is absent keeps the default Color, and a color
    ''' chunk without an &amp;H11 entry gives White.
    ''' </summary>
    Private Structure StudioMaterial
        Dim Name As String                          ' MAT_NAME01: &HA000
        Dim Ambient As Color                           ' MAT_AMBIENT: &HA010
        Dim Diffuse As Color                           ' MAT_DIFFUSE: &HA020
        Dim Specular As Color                          ' MAT_SPECULAR: &HA030
        Dim Shininess As Single                     ' MAT_SHININESS (%): &HA040
        Dim ShininessStrength As Single             ' MAT_SHIN2PCT: &HA041
        Dim TransparencyPercent As Single           ' MAT_TRANSPARENCY: &HA050
        Dim TransparencyFalloffPercent As Single    ' MAT_FALLOFF: &HA052
        Dim ReflectionBlurPercent As Single         ' MAT_REFLECT_BLUR: &HA053
        Dim TextureMap1 As StudioMap                ' MAT_TEX1_MAP: &HA200
    End Structure

    ''' <summary>
    ''' Faces holds indices into the mesh face list, not vertex indices.
    ''' </summary>
    Private Structure StudioFacesMaterialList
        Dim Name As String              ' Name of the mat &HA000
        Dim Faces() As Integer          ' Array of entries &H4130
    End Structure

#End Region

#Region "Private variables"
    ' List of objects contained in the file
    Protected StudioObjectList As List(Of StudioObject)

    ' List of materials contained in the file
    Private _MaterialList As List(Of StudioMaterial)

    Private _LastError As EngineResultType.EngineResult

    ' File properties
    Private _3DSFileName As String          ' Name of the model file
    Private _3DSFileDate As Date            ' Date of the model file
    Private _3DSFileSize As Long            ' Size of the model file in bytes
    ''' <summary>
    ''' Stays "Unknown" unless the signature check passes.
    ''' </summary>
    Private _3DSFileFormat As String = "Unknown"      ' Is the file in binary format ?
    Private _IsValid As Boolean = False       ' Can this object be rendered?

    ' Model properties
    Private _3DSVersion As Integer          ' Version number of the MDL3DS file
    Private _3DSMeshVersion As Integer      ' Version of the triangular mesh binary block

    ''' <summary>
    ''' The object currently being filled; the mesh, vertex, face and UV readers write into it.
    ''' </summary>
    Private _3DSObject As StudioObject

    ' Counts
    Private _SkippedChunks As Integer
    Private _InvalidChunks As Integer
    Private _UnhandledChunks As Integer

    ''' <summary>
    ''' Replaced on every read that passes the signature check.
    ''' </summary>
    Private _Metrics As ModelMetrics
#End Region

#Region "Public properties"
    Public ReadOnly Property FileName As String
        Get
            Return _3DSFileName
        End Get
    End Property

    Public ReadOnly Property FileSize As Long
        Get
            Return _3DSFileSize
        End Get
    End Property

    Public ReadOnly Property FileDate As Date
        Get
            Return _3DSFileDate
        End Get
    End Property

    ''' <summary>
    ''' Built anew on every call from the stored read results.
    ''' </summary>
    Public ReadOnly Property Description As String
        Get
            Return FileDescription()
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            Return _IsValid
        End Get
    End Property

    Public ReadOnly Property Metrics As ModelMetrics
        Get
            Return _Metrics
        End Get
    End Property

    Public Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
        Protected Set(value As EngineResultType.EngineResult)
            _LastError = value
        End Set
    End Property
#End Region

    ' Reads the MDL3DS file into the list of 3DSObject.
    ' This function checks if the file is in binary format
    ' and calls Read3DSFileBinary
    Protected Sub Read3DSFile(source As String)
        ' LastError covers only file-level failures (missing file, exception while checking, wrong
        ' signature); a failed parse leaves it at OK and clears IsValid instead.
        _LastError = EngineResultType.EngineResult.OK
        _3DSFileName = source               ' Store the file name
        _IsValid = False                 ' Assume that the file is not a .MDL 3DS format

        Dim sourcefile As New FileInfo(source)      ' Get info about the file
        If Not (sourcefile.Exists) Then             ' Exit if file doesn't exist
            _LastError = EngineResultType.EngineResult.FileNotFound
            Return
        Else
            _3DSFileSize = sourcefile.Length        ' Store the file length
            _3DSFileDate = sourcefile.LastWriteTime ' Store the modification date and time
        End If

        Dim StudioVersion As Integer        ' Version code of the file (0x4D4D for binary)
        Dim bData(1) As Byte                ' Used to read the first two bytes of the file to determine the file type
        ' Determine if the file is in binary format

        Dim fs As System.IO.FileStream = Nothing
        Try
            fs = New System.IO.FileStream(source, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            ' Read may return fewer than two bytes; a file of 0 or 1 bytes leaves zeros in bData
            ' and fails the signature test below.
            fs.Read(bData, 0, 2)    ' Get first two bytes to determine file type

            fs.Close()
            ' Little-endian 16-bit value; 19789 is &H4D4D, the id of the root chunk.
            StudioVersion = BitConverter.ToUInt16(bData, 0)    ' Convert these two bytes to an integer
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.Exception
            Print("3DSReader.Read3DSFile: Error:" & ex.ToString())
            Return
        Finally
            If fs IsNot Nothing Then fs.Dispose()
        End Try

        If Not (StudioVersion = 19789) Then    ' Is this a binary mdl3ds file?
            _LastError = EngineResultType.EngineResult.InvalidFileFormat
            Print("3DSReader.Read3DSFile: Wrong file format.")    ' Not a binary 3ds mdl file
        Else                                                        ' Yes, File is binary
            _3DSFileFormat = "Binary"                                   ' Store the type of file

            StudioObjectList = New List(Of StudioObject)
            _MaterialList = New List(Of StudioMaterial)
            _Metrics = New ModelMetrics

            ' Read file

            _IsValid = Read3DSFileBinary(source)

            ' Only check the metrics if the reading was ok
            If _IsValid = True Then
                ' The model box is the union of the per-object boxes that ReadVertexList fills in.
                For Each o In StudioObjectList
                    If o.Metrics.MinX < _Metrics.MinX Then _Metrics.MinX = o.Metrics.MinX
                    If o.Metrics.MaxX > _Metrics.MaxX Then _Metrics.MaxX = o.Metrics.MaxX
                    If o.Metrics.MinY < _Metrics.MinY Then _Metrics.MinY = o.Metrics.MinY
                    If o.Metrics.MaxY > _Metrics.MaxY Then _Metrics.MaxY = o.Metrics.MaxY
                    If o.Metrics.MinZ < _Metrics.MinZ Then _Metrics.MinZ = o.Metrics.MinZ
                    If o.Metrics.MaxZ > _Metrics.MaxZ Then _Metrics.MaxZ = o.Metrics.MaxZ
                Next
                ' Dim is the extent and Off the center of the combined box; MinX -2 and MaxX 6
                ' give DimX 8 and OffX 2.
                _Metrics.DimX = Abs(_Metrics.MinX - _Metrics.MaxX)
                _Metrics.DimY = Abs(_Metrics.MinY - _Metrics.MaxY)
                _Metrics.DimZ = Abs(_Metrics.MinZ - _Metrics.MaxZ)
                _Metrics.OffX = (_Metrics.MinX + _Metrics.MaxX) / 2.0F
                _Metrics.OffY = (_Metrics.MinY + _Metrics.MaxY) / 2.0F
                _Metrics.OffZ = (_Metrics.MinZ + _Metrics.MaxZ) / 2.0F
            End If

        End If  ' If StudioVersion = 19789 Then
    End Sub

    ' Returns a string containing a description of the file
    Protected Function FileDescription() As String
        Dim sb As New StringBuilder
        Dim singleline = "============================================================"
        sb.AppendLine(singleline)
        sb.AppendLine("")
        sb.AppendLine("File name:   " & Path.GetFileName(_3DSFileName))
        sb.AppendLine("File size:   " & _3DSFileSize.ToString)
        sb.AppendLine("File date:   " & _3DSFileDate.ToShortDateString)
        sb.AppendLine("File time:   " & _3DSFileDate.ToShortTimeString)
        sb.AppendLine("")
        sb.AppendLine("Unhandled chunks: " & _UnhandledChunks.ToString)
        sb.AppendLine("Skipped chunks:   " & _SkippedChunks.ToString)
        sb.AppendLine("Invalid chunks:   " & _InvalidChunks.ToString)
        sb.AppendLine("")

        ' Only continue if there wasn't a severe reading error
        ' There is a still a chance that the data is messed up
        If Not _IsValid Then
            sb.AppendLine("There were errors while reading the file.")
            sb.AppendLine("")
            sb.AppendLine(singleline)
            Return sb.ToString
        End If

        sb.AppendLine("File format:      " & _3DSFileFormat)
        sb.AppendLine("File version:     " & _3DSVersion.ToString)
        sb.AppendLine("Mesh version:     " & _3DSMeshVersion.ToString)
        sb.AppendLine("")
        sb.AppendLine("Total objects:    " & StudioObjectList.Count.ToString)
        sb.AppendLine("Total materials:  " & _MaterialList.Count.ToString)
        sb.AppendLine("")


        sb.AppendLine(singleline)
        sb.AppendLine("Object(s)")
        sb.AppendLine(singleline)
        sb.AppendLine("")
        For i = 0 To StudioObjectList.Count - 1
            sb.AppendLine("Object index: " & i.ToString)
            sb.AppendLine("Object name:  " & StudioObjectList(i).Name)
            sb.AppendLine("Index count:  " & StudioObjectList(i).IndexBuffer.Length.ToString)
            sb.AppendLine("Vertex count: " & StudioObjectList(i).VertexBuffer.Length.ToString)
            If StudioObjectList(i).TexCoords IsNot Nothing Then
                sb.AppendLine("UV coord.:    " & StudioObjectList(i).TexCoords.Length.ToString)
            Else
                sb.AppendLine("UV coord.:    n/a ")
            End If
            ' Names come in the order their &H4130 chunks appeared in the face chunk.
            For ii = 0 To StudioObjectList(i).MaterialName.Count - 1
                sb.AppendLine("Material " & ii.ToString & ": " & StudioObjectList(i).MaterialName(ii))
            Next
            ' empty line delimiter
            sb.AppendLine("")
        Next

        sb.AppendLine(singleline)
        sb.AppendLine("Material(s)")
        sb.AppendLine(singleline)
        sb.AppendLine("")
        For i = 0 To _MaterialList.Count - 1
            sb.AppendLine("Material index:  " & i.ToString)
            sb.AppendLine("Material name:   " & _MaterialList(i).Name)
            sb.AppendLine("Ambient color:   " & _MaterialList(i).Ambient.ToString)
            sb.AppendLine("Diffuse color:   " & _MaterialList(i).Diffuse.ToString)
            sb.AppendLine("Specular color:  " & _MaterialList(i).Specular.ToString)
            sb.AppendLine("Shininess:       " & _MaterialList(i).Shininess.ToString)
            sb.AppendLine("Shin. strength:  " & _MaterialList(i).ShininessStrength.ToString)
            sb.AppendLine("Transparency:    " & _MaterialList(i).TransparencyPercent.ToString)
            sb.AppendLine("Transp. falloff: " & _MaterialList(i).TransparencyFalloffPercent.ToString)
            sb.AppendLine("Reflection blur: " & _MaterialList(i).ReflectionBlurPercent.ToString)
            sb.AppendLine("Texture map 1:   " & _MaterialList(i).TextureMap1.Name)
            sb.AppendLine("")
        Next


        sb.AppendLine(singleline)
        sb.AppendLine("Model Metrics")
        sb.AppendLine(singleline)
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
        sb.AppendLine(singleline)
        Return sb.ToString
    End Function

#Region "MDL3DS Binary file reading area"

    ' Read the data fie linked with this object if it is in BINARY format
    Private Function Read3DSFileBinary(source As String) As Boolean
        Dim fs As FileStream
        Dim br As BinaryReader = Nothing               ' Used to read binary data from the file
        Try
            fs = New FileStream(source, FileMode.Open, FileAccess.Read, FileShare.Read)
            br = New BinaryReader(fs)               ' Assign reader to the opened file

            Dim BlockType As Integer
            Dim Size As Long

            ' The file is opened a second time, so the signature is read again, which also moves
            ' the reader past it.
            BlockType = br.ReadUInt16()             ' Another test
            If Not (BlockType = 19789) Then    ' Is this a binary mdl3ds file?
                Print("3DSReader.Read3DSFileBinary: Wrong file format.")
                Return False                ' Not a binary 3ds mdl file
            End If

            Size = br.ReadUInt32()                   ' Read Object block size
            ' The root chunk length must equal the file length exactly; a truncated file or
            ' trailing bytes reject the whole file.
            If Not (br.BaseStream.Length = Size) Then
                Print("3DSReader.Read3DSFileBinary: Wrong file size.")
                Return False                ' Not a binary 3ds mdl file
            End If

            ' The counters are reset only after the signature and size checks pass, so an early
            ' rejection leaves the counts of any previous read in place.
            _UnhandledChunks = 0
            _InvalidChunks = 0
            _SkippedChunks = 0

            ' Loop while there is something to read
            Do While br.BaseStream.Position < br.BaseStream.Length
                Dim ChunkType As Integer = br.ReadUInt16()             ' Read a chunk id
                ' The length counts the whole chunk including this 6-byte id and length header, so
                ' each reader below gets ChunkLength - 6 as its body size; a chunk of length 20
                ' has 14 body bytes.
                Dim ChunkLength As Integer = CInt(br.ReadUInt32())      ' Read it's length
                Select Case ChunkType
                    Case &H3D3D         ' MAIN CHUNK

                        ' Nothing is skipped for the main chunk, so the loop walks straight into
                        ' its sub-chunks and reads the object, material and mesh version chunks as
                        ' if they were top-level.
                        Exit Select

                    Case &H4000         ' OBJECT BLOCK
                        Call ReadObject(br, ChunkLength - 6) ' Read the object chunk
                        Exit Select

                    Case &HAFFF         ' MATERIAL BLOCK
                        Call ReadMaterial(br, ChunkLength - 6) ' Read the material
                        Exit Select

                    Case &H2      ' VERSION NUMBER
                        ' The version body is read as one 4-byte value, which assumes a chunk
                        ' length of exactly 10.
                        _3DSVersion = CInt(br.ReadUInt32())             ' Read the version number of the file
                        Print("3DSReader.Read3DSFileBinary: Version: " & _3DSVersion.ToString)
                        Exit Select

                    Case &H3D3E ' MESH VERSION NUMBER
                        _3DSMeshVersion = CInt(br.ReadUInt32())         ' Read the meshversion number of the file
                        Print("3DSReader.Read3DSFileBinary: MeshVersion: " & _3DSMeshVersion.ToString)
                        Exit Select

                    Case &HB000 ' Ignore, keyframer chunk
                        ' Keyframer data is counted as unhandled rather than skipped.
                        SkipBytes(br, ChunkLength - 6)
                        _UnhandledChunks += 1
                        Exit Select

                    Case Else   ' Chunk to be ignored
                        SkipBytes(br, ChunkLength - 6)
                        _SkippedChunks += 1
                        Print("3DSReader.Read3DSFileBinary: Skipped chunk " & ChunkType.ToString & ", " & ChunkLength.ToString)

                        Exit Select
                End Select
            Loop            ' While br.BaseStream.Position < br.BaseStream.Length

            br.Close()


            Return True

        Catch ex As Exception
            Print("3DS Read3DSFileBinary: Error:" & ex.ToString())
            Return False
        Finally
            ' Disposing the reader also closes the FileStream.
            If Not (br Is Nothing) Then br.Dispose()
        End Try
    End Function

    ' Returns a array of bytes of the specified length
    Private Function ReadBytes(ByRef br As BinaryReader, size As Integer) As Byte()
        ' BinaryReader.ReadBytes returns fewer bytes at the end of the stream instead of throwing.
        Return br.ReadBytes(size)   ' Reserve size bytes of the bytearray and read them
    End Function

    ' Returns a null terminated string
    Private Function ReadString(ByRef br As BinaryReader) As String
        Dim sname As New StringBuilder

        Do While (True)
            ' Each byte maps to the character with the same code (0-255); there is no length
            ' limit, and a missing terminator reads until the stream ends and throws.
            Dim letter As Char = ChrW(br.ReadByte())
            If letter = ChrW(0) Then Exit Do
            sname.Append(letter)
        Loop
        Return sname.ToString
    End Function

    Private Function ReadStringChunk(ByRef br As BinaryReader, size As Integer) As String
        Dim ToRead As Integer = size
        Dim Done As Integer = 0
        Dim sname As New StringBuilder

        Do While (True)
            Dim letter As Char = ChrW(br.ReadByte())
            If letter = ChrW(0) Then Exit Do
            sname.Append(letter)
        Loop
        ' Done includes the terminator; padding after a shorter string is skipped so the stream
        ' lands at the chunk end, and a terminator lying past size bytes skips nothing.
        Done = sname.Length + 1
        If (ToRead > Done) Then
            SkipBytes(br, ToRead - Done)

            Print("3DSReader.ReadStringChunk: ToRead: " & ToRead.ToString & ", done: " & Done.ToString)
        End If

        Return sname.ToString
    End Function

    ' Advances the position count pointer in the file
    Private Sub SkipBytes(ByRef br As BinaryReader, size As Integer)
        Dim remaining As Long = br.BaseStream.Length - br.BaseStream.Position
        ' A negative size (a chunk length below 6) or one running past the end of the stream
        ' throws; the Catch in Read3DSFileBinary turns that into a False result, so IsValid stays
        ' False.
        If size < 0 OrElse size > remaining Then
            Throw New InvalidDataException("Chunk length " & size.ToString & " exceeds the available data (" & remaining.ToString & " bytes).")
        End If
        ' Relative seek; the range check above keeps the position inside the stream.
        br.BaseStream.Seek(size, SeekOrigin.Current)
    End Sub

    ' Reads a color value. Returns the color or opaque white
    ' 
    ' 0x0010 - Color in floating point values
    ' 0x0011 - Color in 24 bit format. Size = 9 (bytes)
    ' 0x0012 - Color in 24 bit format
    ' 0x0013 - Color in floating point values
    '
    Private Function ReadColor(ByRef br As BinaryReader, size As Integer) As Color
        Dim ToRead As Integer = size
        Dim Done As Integer = 0
        ' Only an &H11 sub-chunk changes the result; the other color forms are consumed and
        ' counted as unhandled, so the caller gets opaque white for them.
        Dim ColorValue As Color = Color.White

        Do While (Done < ToRead)
            Dim BlockType As Integer = br.ReadUInt16()      ' Read the chunk
            Dim Length As Integer = CInt(br.ReadUInt32())        ' Read it's length

            Select Case BlockType
                Case &H10      ' Color in floating point values, 3 x Single = 12 bytes
                    Dim r As Single = br.ReadSingle()
                    Dim g As Single = br.ReadSingle()
                    Dim b As Single = br.ReadSingle()
                    _UnhandledChunks += 1

                Case &H11      ' Color in 24 bit format, 3 x Byte = 3 bytes
                    Dim r As Integer = br.ReadByte()
                    Dim g As Integer = br.ReadByte()
                    Dim b As Integer = br.ReadByte()
                    ColorValue = Color.FromArgb(255, r, g, b)
                    Exit Select

                Case &H12      ' Color in 24 bit format, 3 x Byte = 3 bytes
                    Dim r As Integer = br.ReadByte()
                    Dim g As Integer = br.ReadByte()
                    Dim b As Integer = br.ReadByte()
                    _UnhandledChunks += 1

                Case &H13      ' Color in floating point values, 3 x Single = 12 bytes
                    Dim r As Single = br.ReadSingle()
                    Dim g As Single = br.ReadSingle()
                    Dim b As Single = br.ReadSingle()
                    _UnhandledChunks += 1

                Case Else   ' Skippable block
                    SkipBytes(br, Length - 6)
                    _SkippedChunks += 1
                    Print("3DSReader.ReadColor: Skipped chunk " & BlockType.ToString & ", " & Length.ToString)
                    Exit Select
            End Select

            ' Length includes the sub-chunk header, so Done moves past the whole sub-chunk; an
            ' overrun is only counted and ends the loop.
            Done += Length
            If Done > ToRead Then
                _InvalidChunks += 1
                Print("3DSReader.ReadColor: Read exceeded chunk size")
            End If
        Loop
        Return ColorValue
    End Function

    ' Reads a percent value, returns the value
    ' Length: 6 + length of the percent value
    Private Function ReadPercent(ByRef br As BinaryReader, size As Integer) As Single
        Dim ToRead As Integer = size
        Dim Done As Integer = 0

        ' Avoid an exception when the read length is invalid
        ' At least 1 byte should be left over for the next chunk
        If ToRead < 8 Then
            ' 8 is the 6-byte sub-chunk header plus a 2-byte integer value, the smallest body that
            ' holds one; anything shorter is skipped whole and 0 is returned.
            SkipBytes(br, ToRead)
            Print("3DSReader.ReadPercent: Invalid call: " & ToRead.ToString)
            Return 0
        End If

        Dim BlockType As Integer = br.ReadUInt16()      ' Read the chunk
        Dim Length As Integer = CInt(br.ReadUInt32())        ' Read it's length
        Done = 6

        Select Case BlockType
            Case &H30      ' Integer percent value
                ' The &H30 form is a 2-byte integer widened to Single; the &H31 form is a 4-byte
                ' Single.
                Return br.ReadUInt16()
            Case &H31      ' Floating point percent value
                Return br.ReadSingle()
            Case Else   ' Skippable block
                ' Done is 6 here, so this skips the rest of the body after the sub-chunk header.
                SkipBytes(br, ToRead - Done)
                _SkippedChunks += 1
                Print("3DSReader.ReadPercent: Skipped chunk: " & BlockType.ToString & ", " & Length.ToString)
                Exit Select
        End Select

        Return 0.0
    End Function

#Region "Object reading functions"

    ' Reads a Object chunk at the current file position
    ' Each object is a 3D panel 
    Private Sub ReadObject(ByRef br As BinaryReader, size As Integer)
        Dim ToRead As Integer = size
        Dim Done As Integer = 0
        Dim sName As String = ReadString(br)
        ' Done counts the name and its terminating zero before the sub-chunks.
        Done = sName.Length + 1

        ' The readers called below write their results into _3DSObject, so it must be replaced
        ' here before the sub-chunk loop; every &H4000 chunk gets a new instance.
        _3DSObject = New StudioObject
        _3DSObject.Name = sName

        Do While (Done < ToRead)
            Dim BlockType As Integer = br.ReadUInt16()      ' Read the chunk
            Dim Length As Integer = CInt(br.ReadUInt32())        ' Read it's length

            Select Case BlockType
                Case &H4100     ' Triangular mesh data
                    Dim res = ReadTriangularMesh(br, Length - 6) ' Read it
                    If res = True Then              ' True means successful
                        ' Only objects whose mesh chunk did not overrun its size are added;
                        ' otherwise the object is dropped.
                        StudioObjectList.Add(_3DSObject)
                    End If

                    Exit Select

                Case &H4600     ' Reserved, not documented, unhandled
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case &H4700     ' Camera info, not handled
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case Else      ' Skippable block
                    SkipBytes(br, Length - 6)
                    _SkippedChunks += 1
                    Print("3DSReader.ReadObject: Skipped chunk: " & BlockType.ToString & ", " & Length.ToString)
                    Exit Select
            End Select

            Done += Length
            ' An overrun is only counted; the loop ends because Done is no longer below ToRead.
            If Done > ToRead Then
                _InvalidChunks += 1
                Print("3DSReader.ReadObject: Read exceeded chunk size")
            End If
        Loop

    End Sub

    ' Reads a mesh chunk at the current file position
    ' Each mesh consists of vertices and indices (a number of triangles)
    ' Returns true if the read was successful
    Private Function ReadTriangularMesh(ByRef br As BinaryReader, size As Integer) As Boolean
        Dim ToRead As Integer = size
        Dim Done As Integer = 0

        Do While (Done < ToRead)
            Dim BlockType As Integer = br.ReadUInt16()      ' Read the chunk
            Dim Length As Integer = CInt(br.ReadUInt32())        ' Read it's length

            Select Case BlockType
                Case &H4110     ' List of vertices
                    Dim ReadVertices = ReadVertexList(br, CInt(Length - 6))
                    If ReadVertices Then
                    End If
                    Exit Select

                Case &H4120     ' Face description, this contains the indices
                    Dim ReadIndices = ReadFacesDescription(br, CInt(Length - 6))
                    If ReadIndices Then

                    End If
                    Exit Select

                Case &H4140     ' Mapping coordinates
                    Dim ReadUV = ReadMappingCoordinatesList(br, CInt(Length - 6))
                    If ReadUV Then
                    End If
                    Exit Select

                Case &H4160     ' Local coordinate system, to be ignored
                    Dim ReadLocalCoord = ReadLocalCoordinateSystem(br, CInt(Length - 6))
                    If ReadLocalCoord Then
                    End If
                    Exit Select

                Case &H4165     ' Unhandled
                    SkipBytes(br, CInt(Length - 6))
                    _UnhandledChunks += 1
                    Exit Select

                Case Else      ' Skippable block
                    SkipBytes(br, CInt(Length - 6))
                    _SkippedChunks += 1
                    Print("3DSReader.ReadTriangularMesh: Skipped chunk: " & BlockType.ToString & ", " & Length.ToString)
                    Exit Select
            End Select

            ' Once Done passes ToRead the mesh is reported as failed, and ReadObject then leaves
            ' the object out of the list.
            Done += Length
            If Done > ToRead Then
                _InvalidChunks += 1
                Print("3DSReader.ReadTriangularMesh: Read exceeded chunk size")
                Return False
            End If
        Loop
        Return True
    End Function

    ' Reads the list of vertices from a mesh chunk
    Private Function ReadVertexList(ByRef br As BinaryReader, size As Integer) As Boolean
        Dim ToRead As Integer = size
        Dim Done As Integer = 0

        ' The count is 2 bytes, so a mesh holds at most 65535 vertices.
        Dim NumVertices As Integer = br.ReadUInt16()
        Done += 2

        ' Fill the array of vertices
        Dim VertexBuffer(NumVertices - 1) As Vector3
        Dim ObjectMetrics = New ModelMetrics
        For i = 0 To NumVertices - 1
            VertexBuffer(i).X = br.ReadSingle()
            VertexBuffer(i).Y = br.ReadSingle()
            VertexBuffer(i).Z = br.ReadSingle()
            ' Get the metrics while reading the 3D coords for the vertices
            If VertexBuffer(i).X < ObjectMetrics.MinX Then
                ObjectMetrics.MinX = VertexBuffer(i).X
            End If
            If VertexBuffer(i).X > ObjectMetrics.MaxX Then
                ObjectMetrics.MaxX = VertexBuffer(i).X
            End If
            If VertexBuffer(i).Y < ObjectMetrics.MinY Then
                ObjectMetrics.MinY = VertexBuffer(i).Y
            End If
            If VertexBuffer(i).Y > ObjectMetrics.MaxY Then
                ObjectMetrics.MaxY = VertexBuffer(i).Y
            End If
            If VertexBuffer(i).Z < ObjectMetrics.MinZ Then
                ObjectMetrics.MinZ = VertexBuffer(i).Z
            End If
            If VertexBuffer(i).Z > ObjectMetrics.MaxZ Then
                ObjectMetrics.MaxZ = VertexBuffer(i).Z
            End If
        Next

        ' Each vertex is three 4-byte Singles; 100 vertices need a body of exactly 2 + 1200 = 1202
        ' bytes.
        Done += NumVertices * 12

        If (Done <> ToRead) Then            ' Data is probably corrupt
            _InvalidChunks += 1
            Print("3DSReader.ReadVertexList: Read does not match chunk size")
            Return False
        Else
            ' The vertices and metrics are stored only when the byte count matches; otherwise the
            ' object keeps its earlier values.
            _3DSObject.VertexBuffer = VertexBuffer
            _3DSObject.Metrics = ObjectMetrics
            Return True
        End If
    End Function

    ' Reads the faces that form the mesh
    ' Faces can have different materials and consists of three indices pointing to a vertex
    ' The three indices are also used to calculate the faces normal
    ' 2 bytes index values followed by a 2 bytes flags value
    Private Function ReadFacesDescription(ByRef br As BinaryReader, size As Integer) As Boolean
        Dim NumVertices As Integer = br.ReadUInt16()
        ' Fill the array of indices and read the "flags" value
        Dim IndexBuffer(NumVertices * 3 - 1) As Integer
        Dim Counter = -1
        For i = 0 To NumVertices - 1
            Counter += 1
            IndexBuffer(Counter) = br.ReadUInt16()
            Counter += 1
            IndexBuffer(Counter) = br.ReadUInt16()
            Counter += 1
            IndexBuffer(Counter) = br.ReadUInt16()
            ' The flag word is read only to move the stream on to the next face.
            br.ReadUInt16() ' Flag is not handled
        Next
        _3DSObject.IndexBuffer = IndexBuffer
        ' Each face takes 8 bytes (three 2-byte indices and a 2-byte flag) after the 2-byte count,
        ' so a body of 100 bytes with 10 faces leaves 100 - 82 = 18 bytes of sub-chunks.
        Dim ToRead As Integer = size - (NumVertices * 8 + 2)
        Dim Done As Integer = 0

        Do While Done < ToRead
            Dim BlockType As Integer = br.ReadUInt16()
            Dim Length As Integer = CInt(br.ReadUInt32())

            Select Case BlockType
                Case &H4130 ' Faces material list
                    ' Store the face material(s) information for this mesh
                    Dim facematerial = ReadFacesMaterialList(br, Length - 6) ' Read the material name and its faces
                    ' MaterialName and MaterialFaceSet are appended together, so entry i of one
                    ' belongs to entry i of the other.
                    _3DSObject.MaterialName.Add(facematerial.Name)
                    _3DSObject.MaterialFaceSet.Add(facematerial.Faces)
                    Exit Select

                Case &H4150 ' Smoothing group, not handled
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case Else ' Skippable block
                    SkipBytes(br, Length - 6)
                    _SkippedChunks += 1
                    Print("3DSReader.ReadFacesDescription: Skipped chunk: " & BlockType.ToString & ", " & Length.ToString)
                    Exit Select
            End Select

            Done += Length
            If Done > ToRead Then
                _InvalidChunks += 1
                Print("3DSReader.ReadFacesDescription: Read exceeded chunk size")
                Return False
            End If
        Loop
        Return True
    End Function

    ' Read the material name and the faces thai have this material
    ' Each material has a name (ended with 0 byte) and a list of indices, pointing to which faces of the object this
    ' material should be applied to. A face can have more than one material (not very common)
    ' The format is the following:
    ' Name = NULL terminated ascii string
    ' Integer = Number of faces this material applies to
    ' Integer = Index # of looked up face
    Private Function ReadFacesMaterialList(ByRef br As BinaryReader, size As Integer) As StudioFacesMaterialList
        Dim ToRead As Integer = size
        Dim Done As Integer = 0
        Dim g As New StudioFacesMaterialList
        Dim MaterialName As String = ReadString(br)
        ' Done counts the terminating zero byte; a 4-character name with 3 face entries must add
        ' up to 5 + 2 + 6 = 13 bytes.
        Done = MaterialName.Length + 1

        Dim NumberOfEntries As Integer = br.ReadUInt16()
        Done += 2

        Dim NumFaces(NumberOfEntries - 1) As Integer

        For i = 0 To NumberOfEntries - 1
            NumFaces(i) = br.ReadUInt16()
        Next

        Done += NumberOfEntries * 2

        ' On a mismatch the returned structure keeps Name and Faces as Nothing, and the caller
        ' still appends them.
        If (Done <> ToRead) Then 'data is probably corrupt
            _InvalidChunks += 1
            Print("3DSReader.ReadFacesMaterialList: Read does not match chunk size")
        Else
            g.Name = MaterialName
            g.Faces = NumFaces
        End If
        Return g
    End Function

    ' Reads a list of (u,v) texture point references
    Private Function ReadMappingCoordinatesList(ByRef br As BinaryReader, size As Integer) As Boolean
        Dim ToRead As Integer = size
        Dim Done As Integer = 0

        Dim NumberOfEntries As Integer = br.ReadUInt16()
        Done += 2
        Dim uvt(NumberOfEntries - 1) As Vector2

        For i = 0 To NumberOfEntries - 1
            uvt(i).X = br.ReadSingle()
            uvt(i).Y = br.ReadSingle()
        Next
        ' Each UV pair is two 4-byte Singles; 24 pairs need a body of exactly 2 + 192 = 194 bytes.
        Done += NumberOfEntries * 8

        If (Done <> ToRead) Then 'data is probably corrupt
            _InvalidChunks += 1
            Print("3DSReader.ReadMappingCoordinatesList: Read does not match chunk size")
            Return False
        Else
            _3DSObject.TexCoords = uvt
            Return True
        End If
    End Function

    ' Reads a local coordinate system chunk
    Private Function ReadLocalCoordinateSystem(ByRef br As BinaryReader, size As Integer) As Boolean
        ' Always consumes 12 Singles (48 bytes) whatever size says, so the chunk body has to be
        ' exactly 48 bytes for the caller's Done count to match the stream.
        Dim mx As StudioMatrix
        mx.M11 = br.ReadSingle()
        mx.M21 = br.ReadSingle()
        mx.M31 = br.ReadSingle()
        mx.M12 = br.ReadSingle()
        mx.M22 = br.ReadSingle()
        mx.M32 = br.ReadSingle()
        mx.M13 = br.ReadSingle()
        mx.M23 = br.ReadSingle()
        mx.M33 = br.ReadSingle()
        mx.M41 = br.ReadSingle()
        mx.M42 = br.ReadSingle()
        mx.M43 = br.ReadSingle()
        ' The three axis triples fill the columns of the upper 3x3 in file order and the origin
        ' fills M41-M43; the fourth column is set to 0, 0, 0, 1 to complete a 4x4 affine matrix.
        mx.M14 = 0.0F
        mx.M24 = 0.0F
        mx.M34 = 0.0F
        mx.M44 = 1.0F
        Return True
    End Function

#End Region

#Region "Material reading functions"

    ' Returns information about a color map
    Private Function ReadMapData(ByRef br As BinaryReader, size As Integer) As StudioMap
        Dim ToRead As Integer = size
        Dim Done As Integer = 0
        Dim mapdata As New StudioMap

        Do While (Done < ToRead)
            Dim BlockType As Integer = br.ReadUInt16()      ' Read the chunk
            Dim Length As Integer = CInt(br.ReadUInt32())        ' Read it's length

            Select Case BlockType
                Case &HA300           ' Material map filename
                    ' ReadStringChunk skips padding after the name, so the stream stays in step
                    ' with Length.
                    mapdata.Name = ReadStringChunk(br, Length - 6)
                    Exit Select

                Case &HA351           ' Map flags, unhandled
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case &HA353           ' Blurr height
                    ' Each map parameter is read as one 4-byte Single, which assumes a 4-byte
                    ' body.
                    mapdata.BlurPercent = br.ReadSingle()
                    Exit Select

                Case &HA354           ' Vertical scale
                    mapdata.VScale = br.ReadSingle()
                    Exit Select

                Case &HA356           ' Horizontal scale
                    mapdata.UScale = br.ReadSingle()
                    Exit Select

                Case &HA358           ' U offset
                    mapdata.UOffset = br.ReadSingle()
                    Exit Select

                Case &HA35A            ' V offset
                    mapdata.VOffset = br.ReadSingle()
                    Exit Select

                Case &HA35C        ' Rotation angle W
                    mapdata.RotationAngle = br.ReadSingle()
                    Exit Select

                Case &HA360
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case &HA362
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case &HA364
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case &HA366
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case &HA368
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case Else       ' Skippable block
                    SkipBytes(br, Length - 6)
                    _SkippedChunks += 1
                    Print("3DSReader.ReadMapData: Skipped chunk " & BlockType.ToString & ", " & Length.ToString)
                    Exit Select
            End Select

            Done += Length
            If Done > ToRead Then
                _InvalidChunks += 1
                Print("3DSReader.ReadMapData: Read exceeded chunk size.")
            End If
        Loop
        Return mapdata

    End Function

    ' Reads a material chunk at the current file position
    ' A material block can include many material entries.
    ' [length][id][material name].....[length][id][material name]......
    ' Each material entry has a name (NULL terminated string) and other data
    ' The file contains usually a ambient and a diffuse color
    ' A material entry contains information like the material name, color, reflectance values, shininess, 
    ' light effects and texture data
    Private Sub ReadMaterial(ByRef br As BinaryReader, size As Integer)
        Dim ToRead As Integer = size            ' Determine the bytes to read
        Dim Done As Integer = 0
        Dim material As New StudioMaterial      ' Material object

        Do While (Done < ToRead)
            Dim BlockType As Integer = br.ReadUInt16()      ' Read the chunk
            Dim Length As Integer = CInt(br.ReadUInt32())        ' Read it's length

            Select Case BlockType
                Case &HA000           ' Material name in ASCIIZ format, variable length
                    material.Name = ReadStringChunk(br, Length - 6)
                    Exit Select


                Case &HA010           ' Ambient color single
                    ' Each color chunk holds its own sub-chunks, which ReadColor walks within
                    ' Length - 6 bytes.
                    material.Ambient = ReadColor(br, Length - 6)
                    Exit Select

                Case &HA020           ' Diffuse color single
                    material.Diffuse = ReadColor(br, Length - 6)
                    Exit Select

                Case &HA030           ' Specular color single
                    material.Specular = ReadColor(br, Length - 6)
                    Exit Select

                Case &HA040      ' Shininess
                    ' The percent value is itself wrapped in an &H30 or &H31 sub-chunk.
                    material.Shininess = ReadPercent(br, Length - 6)
                    Exit Select

                Case &HA041       ' Shine strength
                    material.ShininessStrength = ReadPercent(br, Length - 6)
                    Exit Select

                Case &HA050        ' Transparency value
                    material.TransparencyPercent = ReadPercent(br, Length - 6)
                    Exit Select

                Case &HA052       ' Fall off
                    material.TransparencyFalloffPercent = ReadPercent(br, Length - 6)
                    Exit Select

                Case &HA053  ' Reflection blur
                    material.ReflectionBlurPercent = ReadPercent(br, Length - 6)
                    Exit Select

                Case &HA081            ' 2 sided on
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case &HA084            ' Additive
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case &HA087            ' Wire width
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case &HA100            ' Filter, unhandled
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Exit Select

                Case &HA200            ' Diffuse texture map
                    material.TextureMap1 = ReadMapData(br, Length - 6)
                    Exit Select

                Case &HA204   ' Specular map
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Print("3DSReader.ReadMaterial: Unhandled specular map")
                    Exit Select

                Case &HA210   ' Opacity map
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Print("3DSReader.ReadMaterial: Unhandled opacity map")
                    Exit Select

                Case &HA220   ' Reflection map
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Print("3DSReader.ReadMaterial: " & " Unhandled reflection map")
                    Exit Select

                Case &HA230   ' Bump map
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Print("3DSReader.ReadMaterial: " & " Unhandled bump map")
                    Exit Select

                Case &HA33A  ' Texture map 2
                    SkipBytes(br, Length - 6)
                    _UnhandledChunks += 1
                    Print("3DSReader.ReadMaterial: " & " Unhandled texture map 2")
                    Exit Select

                Case Else       ' Skippable block
                    SkipBytes(br, Length - 6)
                    _SkippedChunks += 1
                    Print("3DSReader.ReadMaterial: Skipped chunk " & BlockType.ToString & ", " & Length.ToString)
                    Exit Select
            End Select

            Done += Length
            If Done > ToRead Then
                _InvalidChunks += 1
                Print("3DSReader.ReadMaterial: Read exceeded chunk size")
            End If
        Loop
        ' One material is added per &HAFFF block even without a name chunk, in which case Name is
        ' Nothing.
        _MaterialList.Add(material)

    End Sub

#End Region


#End Region

End Class    ' Class StudioReader
