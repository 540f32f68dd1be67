Imports System.Globalization
Imports System.IO
Imports System.Text
Imports SlimDX
Imports System.Windows.Forms

''' <summary>
''' Holds a model as three lists. IndexList has three entries per kept facet, NormalList one entry
''' per kept facet, and VertexList is addressed by those indices. Derived classes load and save
''' through the protected ReadSTLFile and WriteBack methods.
''' </summary>
Public MustInherit Class STLReader
    'Standard Triangle Language (STL) file reading base class
    'Currently supports ASCII and binary file formats

    'Read STL file format
    'Multiple facets with indices to vertices
    Protected IndexList As List(Of Integer)
    'Three float values for each normal
    Protected NormalList As List(Of Vector3)
    'Vertices
    Protected VertexList As List(Of Vector3)

#Region "Properties"
    Private _LastError As EngineResultType.EngineResult     'Last file operation error
    Private _StlFileName As String                          'Short file name of STL file
    Private _StlFileDate As DateTime                        'STL file's last write time
    Private _StlFileSize As Long                            'STL file size
    Private _StlFileFormat As String                        'STL file format (ASCII/BINARY)
    Private _StlModelName As String                         'Solid model name
    Private _Metrics As ModelMetrics                        'Model measurements

    'PUBLIC Properties
    Public ReadOnly Property FileName() As String           'Short file name ONLY (with extension, NO folder)
        Get
            Return _StlFileName
        End Get
    End Property

    Public ReadOnly Property FileSize() As Long             'File size in bytes
        Get
            Return _StlFileSize
        End Get
    End Property

    Public ReadOnly Property FileDate() As DateTime         'File last write time
        Get
            Return _StlFileDate
        End Get
    End Property

    Public ReadOnly Property FileFormat() As String         'File format (ASCII/Binary)
        Get
            Return _StlFileFormat
        End Get
    End Property

    Public ReadOnly Property Description() As String        'Detailed description of model
        Get
            Return FileDescription()
        End Get
    End Property
    Private _IsValid As Boolean = False

    Public ReadOnly Property IsValid() As Boolean           'True if model is valid
        Get
            Return _IsValid
        End Get
    End Property
    Private _CompactMode As Boolean = False

    Public ReadOnly Property Compact() As Boolean           'True if compact mode (face merging)
        Get
            Return _CompactMode
        End Get
    End Property

    Public ReadOnly Property Indices() As Integer           'Number of indices
        Get
            Return IndexList.Count
        End Get
    End Property

    Public ReadOnly Property Vertices() As Integer          'Number of vertices
        Get
            Return VertexList.Count
        End Get
    End Property

    Public ReadOnly Property Metrics() As ModelMetrics      'Model measurements
        Get
            Return _Metrics
        End Get
    End Property

    'LastError set Protected -- may only be assigned WITHIN class framework; read-only to external users
    Public Property LastError() As EngineResultType.EngineResult            'Return last file IO related error
        Get
            Return _LastError
        End Get
        Protected Set(value As EngineResultType.EngineResult)
            _LastError = value
        End Set
    End Property

#End Region

#Region "Private Variables"
    Private _VertexNum As Integer                           'Total number of vertex fetched
    Private _InvalidFacets As Integer                       'Invalid facets
#End Region

#Region "Constructor"
    Public Sub New()                                        'Default constructor
        IndexList = New List(Of Integer)
        NormalList = New List(Of Vector3)
        VertexList = New List(Of Vector3)
    End Sub
#End Region

#Region "Access Model Data"
    Public Function GetFacets() As StandardFaceType.StdFace()
        'Returns array of indices that make up STL facets
        _LastError = EngineResultType.EngineResult.OK

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound
            Console.WriteLine("STLReader.GetFacets: No data found.")
            ' New StdFace(0) creates one element, not an empty array, and the other getters fall
            ' back the same way. Callers must check IsValid or LastError rather than the length.
            ' LastError is reset on entry, so it reflects only the latest call.
            Return New StandardFaceType.StdFace(0) {}
        End If

        ' For 12 indices this is 3, and with inclusive bounds the array holds 4 faces.
        Dim iMaxIndex As Integer = (IndexList.Count \ 3) - 1
        Dim tFace(iMaxIndex) As StandardFaceType.StdFace
        Dim n As Integer = 0

        For i As Integer = 0 To IndexList.Count - 1 Step 3
            tFace(n).i1 = IndexList(i)
            tFace(n).i2 = IndexList(i + 1)
            tFace(n).i3 = IndexList(i + 2)
            n += 1
        Next i

        Return tFace
    End Function

    Public Function GetIndices() As Integer()
        'Returns model indices
        _LastError = EngineResultType.EngineResult.OK

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound
            Console.WriteLine("STLReader.GetIndices: No data found.")
            Return New Integer(0) {}
        End If

        ' ToArray returns a copy, so changes to it do not reach the stored list.
        Return IndexList.ToArray
    End Function

    Public Function GetNormals() As Vector3()
        'Returns model facet normals
        _LastError = EngineResultType.EngineResult.OK

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound
            Console.WriteLine("STLReader.GetNormals: No data found.")
            Return New Vector3(0) {}
        End If

        Return NormalList.ToArray
    End Function

    Public Function GetVertices() As Vector3()
        'Returns model vertices
        _LastError = EngineResultType.EngineResult.OK

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound
            Console.WriteLine("STLReader.GetVertices: No data found.")
            Return New Vector3(0) {}
        End If

        Return VertexList.ToArray
    End Function

#End Region


    'FILE READER --------------------------------------------------------------
#Region "Read STL File"
    ''' <summary>
    ''' Clears all lists, metrics and validity before touching the file, so a failed read leaves an
    ''' empty, invalid model. IsValid becomes True only when a reader finishes without an exception,
    ''' even if no facets were found.
    ''' </summary>
    Protected Sub ReadSTLFile(ByVal source As String, ByVal compact As Boolean)
        'Read STL file in ascii / binary format
        'the 'compact' mode merges duplicate vertices (slows read down, but file
        'size is greatly reduced) and is a future addition (not complete)
        _LastError = EngineResultType.EngineResult.OK       'Reset last error

        'clear data
        IndexList.Clear()
        NormalList.Clear()
        VertexList.Clear()

        _VertexNum = 0                                      'Total vertices so far
        _Metrics = New ModelMetrics                         '(Re)-initialize

        ' Kept as passed, with any folder. The description shows only Path.GetFileName of it.
        _StlFileName = source                               'File to read
        _IsValid = False                                    '(Pessimistically) assume invalid

        _CompactMode = compact                              'Readback mode

        'Gather information about file being read
        '----------------------------------------
        Dim fi As New FileInfo(_StlFileName)                'File info
        If Not fi.Exists Then                               'File does not exist, return!
            _LastError = EngineResultType.EngineResult.FileNotFound
            Return
        End If

        'Get file information
        _StlFileSize = fi.Length                            'File size
        _StlFileDate = fi.LastWriteTime                     'Last modified date and time

        ' Array bounds are inclusive, so this holds the 80-byte header and the facet count.
        Dim sHeader(83) As Byte                             'STL headercode
        Dim sFormat As String                               'STL file format text code

        Dim fs As FileStream = Nothing
        Try
            'Open STL file and read file format
            'We do this by reading in the first 5 characters of the header code
            '- if 'solid', then ASCII format
            '- else Binary format
            fs = New FileStream(_StlFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' In a file shorter than five bytes the unread bytes stay zero, so it cannot match
            ' "solid" and is read as binary.
            fs.Read(sHeader, 0, 84)
            ' Closed here because each reader opens the file again by name from the start.
            fs.Close()

            'Convert header to string
            sFormat = Encoding.ASCII.GetString(sHeader, 0, 5)

            ' The comparison ignores case. A binary file whose 80-byte header also begins with
            ' these five letters is known by its length, 84 bytes and 50 per counted facet.
            If LCase(sFormat) = "solid" And _StlFileSize <> 84L + 50L * BitConverter.ToUInt32(sHeader, 80) Then 'Try ASCII format
                _StlFileFormat = "ASCII"                'Set text format
                _IsValid = ReadSTLAscii()               'Read ASCII format
            Else
                _StlFileFormat = "Binary"               'Set text format
                _IsValid = ReadSTLBinary()              'Read binary format
            End If

            'If valid, calculate model metrics
            If _IsValid Then
                ' Set the dimensions and the offsets
                _Metrics.DimX = Math.Abs(_Metrics.MinX - _Metrics.MaxX)
                _Metrics.DimY = Math.Abs(_Metrics.MinY - _Metrics.MaxY)
                _Metrics.DimZ = Math.Abs(_Metrics.MinZ - _Metrics.MaxZ)
                _Metrics.OffX = (_Metrics.MinX + _Metrics.MaxX) / 2.0F
                _Metrics.OffY = (_Metrics.MinY + _Metrics.MaxY) / 2.0F
                _Metrics.OffZ = (_Metrics.MinZ + _Metrics.MaxZ) / 2.0F
            End If

        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.Exception
            Console.WriteLine("STLReader.ReadSTLFile: Error: " & ex.ToString)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
        End Try
    End Sub

#End Region

    'Get model description
    Protected Function FileDescription() As String
        Const dLiner = "============================================================"
        Dim dDetails As New StringBuilder               'String construction 

        dDetails.AppendLine(dLiner)
        dDetails.AppendLine("")
        dDetails.AppendLine("File name:    " & Path.GetFileName(_StlFileName))
        dDetails.AppendLine("File size:    " & _StlFileSize.ToString)
        dDetails.AppendLine("File date:    " & _StlFileDate.ToShortDateString)
        dDetails.AppendLine("File time:    " & _StlFileDate.ToShortTimeString)
        dDetails.AppendLine("File format:  " & _StlFileFormat)
        dDetails.AppendLine("")
        dDetails.AppendLine(dLiner)
        dDetails.AppendLine("Model Data")
        dDetails.AppendLine(dLiner)
        dDetails.AppendLine("")
        dDetails.AppendLine("Solid:        " & _StlModelName)
        dDetails.AppendLine("Indices:      " & IndexList.Count)
        dDetails.AppendLine("Facets:       " & IndexList.Count \ 3)
        dDetails.AppendLine("Normals:      " & NormalList.Count)
        dDetails.AppendLine("Vertices:     " & VertexList.Count.ToString)
        dDetails.AppendLine("Invalid:      " & _InvalidFacets.ToString)
        dDetails.AppendLine("")
        dDetails.AppendLine(dLiner)
        dDetails.AppendLine("Model Metrics")
        dDetails.AppendLine(dLiner)
        dDetails.AppendLine("")
        dDetails.AppendLine("Minimum X:    " & _Metrics.MinX.ToString)
        dDetails.AppendLine("Minimum Y:    " & _Metrics.MinY.ToString)
        dDetails.AppendLine("Minimum Z:    " & _Metrics.MinZ.ToString)
        dDetails.AppendLine("")
        dDetails.AppendLine("Maximum X:    " & _Metrics.MaxX.ToString)
        dDetails.AppendLine("Maximum Y:    " & _Metrics.MaxY.ToString)
        dDetails.AppendLine("Maximum Z:    " & _Metrics.MaxZ.ToString)
        dDetails.AppendLine("")
        dDetails.AppendLine("Dimension X:  " & _Metrics.DimX.ToString)
        dDetails.AppendLine("Dimension Y:  " & _Metrics.DimY.ToString)
        dDetails.AppendLine("Dimension Z:  " & _Metrics.DimZ.ToString)
        dDetails.AppendLine("")
        dDetails.AppendLine("Offset X:     " & _Metrics.OffX.ToString)
        dDetails.AppendLine("Offset Y:     " & _Metrics.OffY.ToString)
        dDetails.AppendLine("Offset Z:     " & _Metrics.OffZ.ToString)
        dDetails.AppendLine("")
        dDetails.AppendLine(dLiner)

        Return dDetails.ToString
    End Function

#Region "Access ASCII Files"

    'Read ASCII STL file format
    Private Function ReadSTLAscii() As Boolean
        Dim bProgress As Single                         'Progress count
        Dim facetCount As Integer                       'Facet count
        Dim tmp As String                               'Temporary string storage
        Dim normalString As String

        Const FACET_TEXT_LENGTH As Integer = 290        'Approximate facet text length
        Const PROGRESS_PERCENT_ADJUSTMENT As Single = 1.1F      'Progress bar adjustment
        Const singlePcnt As Single = 100.0F

        'Try to read text file
        '---------------------
        Dim sr As StreamReader = Nothing
        Try
            ' The facet count is only estimated from file size, for capacity and progress, and the
            ' lists grow past it when needed. Example: a 29,000-byte file gives 100, raised to
            ' 110. A file under 290 bytes gives 0 and an infinite step, which does not throw.
            Dim estFacets As Integer = CInt(Me._StlFileSize \ FACET_TEXT_LENGTH)
            estFacets = CInt(estFacets * PROGRESS_PERCENT_ADJUSTMENT)
            Dim stepPcnt As Single = singlePcnt / estFacets

            'Resize storage
            NormalList.Capacity = estFacets
            IndexList.Capacity = estFacets * 3
            If Not _CompactMode Then
                VertexList.Capacity = estFacets * 3
            Else
                VertexList.Capacity = estFacets
            End If

            '====================================================
            'Read records
            Dim fs As New FileStream(Me._StlFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            sr = New StreamReader(fs)

            ' Extract the model name
            tmp = sr.ReadLine()
            If tmp.Length > 5 Then
                _StlModelName = Right(tmp, tmp.Length - 5).Trim
            Else
                _StlModelName = "-"
            End If

            While Not sr.EndOfStream
                ' A facet is expected as a "facet normal" line followed by one "outer loop" line
                ' and three vertex lines. Those lines are taken by position, not checked. A line
                ' missing at end of file reads as Nothing and parses as (0, 0, 0).
                normalString = sr.ReadLine()

                ' Find a normal line for a facet
                If InStr(1, normalString, "facet normal") <> 0 Then

                    ' Skip the next line (outer loop)
                    sr.ReadLine()

                    ' Read in vertex a
                    tmp = sr.ReadLine()
                    ' The index comes back as a Single, which holds integers exactly only up to
                    ' 16,777,216. Above that the converted index rounds.
                    Dim ai As Integer = CInt(AscToVertex(tmp))

                    ' Read in vertex b
                    tmp = sr.ReadLine()
                    Dim bi As Integer = CInt(AscToVertex(tmp))

                    ' Read in vertex c
                    tmp = sr.ReadLine()

                    ' Verify that the indexes are not the same when read in (i.e. facet is not an edge)
                    If Not (ai = bi) Then
                        Dim ci As Integer = CInt(AscToVertex(tmp))
                        ' As in the binary reader, only compact mode can produce equal indices
                        ' here. When ai = bi, vertex c's line is consumed but never parsed or
                        ' stored.
                        If Not (ci = ai) And Not (ci = bi) Then
                            ' The normal is added only for kept facets, so NormalList entry j-1
                            ' always belongs to facet j. Both writers rely on this pairing.
                            AscToNormal(normalString)

                            ' No match found ... add to index list
                            IndexList.Add(ai)
                            IndexList.Add(bi)
                            IndexList.Add(ci)
                        End If
                    End If

                    ' Read in facet count
                    facetCount += 1

                    ' Increment progress bar count
                    bProgress += stepPcnt
                End If

                ' DoEvents lets the form process messages during long reads. Handlers run here
                ' must not start another read on this object while the lists are being filled. The
                ' test also passes on every line while facetCount sits on a multiple of 1000,
                ' including before the first facet.
                If (facetCount Mod 1000) = 0 Then
                    Application.DoEvents()
                End If
            End While

            sr.Close()

            ' facetCount includes every facet record, kept or not. Example: 100 records with 97
            ' kept gives 3 invalid facets.
            _InvalidFacets = facetCount - (IndexList.Count \ 3)
            Return True

        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.Exception
            Console.WriteLine("STLReader.ReadSTLAscii: Error: " & ex.ToString)
            Return False
        Finally
            If sr IsNot Nothing Then sr.Dispose()
        End Try
    End Function

    'Convert an ASCII vertex line to Vertex object
    'returns index to found or new vertex
    Private Function AscToVertex(ByVal z As String) As Single
        Dim x As Single, y As Single, zz As Single  'Parsed vertex (x, y, z)
        Dim i As Integer, j As Integer
        Dim l As Integer = Len(z)

        ' Get the z
        For i = l - 1 To 1 Step -1
            If Mid(z, i, 1) = " " Then
                zz = CSng(Val(Mid(z, i, l)))
                j = i - 1
                Exit For
            End If
        Next
        ' Get the y
        For i = j - 1 To 1 Step -1
            If Mid(z, i, 1) = " " Then
                y = CSng(Val(Mid(z, i, j - i + 1)))
                j = i - 1
                Exit For
            End If
        Next
        ' Get the x
        For i = j - 1 To 1 Step -1
            If Mid(z, i, 1) = " " Then
                x = CSng(Val(Mid(z, i, j - i + 1)))
                Exit For
            End If
        Next

        Dim V As New Vector3(x, y, zz)                  'New vertex

        ' Compact mode compares exactly, with no tolerance, against every stored vertex, newest
        ' first. Each new vertex therefore costs a scan of the whole list, and coordinates that
        ' differ only by rounding stay separate.
        If _CompactMode Then                            'In compact mode merge duplicates
            For i = 1 To _VertexNum
                If VertexList(_VertexNum - i) = V Then  'Vertex found, return index
                    Return _VertexNum - i
                End If
            Next
        End If

        'New vertex, add to list and return index
        VertexList.Add(V)                               'Add to list
        ' Rises with every Add, so it always equals VertexList.Count during a read.
        _VertexNum += 1

        ' Update the model metrics
        If V.X < _Metrics.MinX Then
            _Metrics.MinX = V.X
        End If
        If V.X > _Metrics.MaxX Then
            _Metrics.MaxX = V.X
        End If
        If V.Y < _Metrics.MinY Then
            _Metrics.MinY = V.Y
        End If
        If V.Y > _Metrics.MaxY Then
            _Metrics.MaxY = V.Y
        End If
        If V.Z < _Metrics.MinZ Then
            _Metrics.MinZ = V.Z
        End If
        If V.Z > _Metrics.MaxZ Then
            _Metrics.MaxZ = V.Z
        End If

        Return _VertexNum - 1                           'Return index
    End Function

    'Convert an ASCII normal line to a Normal object
    Private Sub AscToNormal(ByVal z As String)
        Dim x As Single, y As Single, zz As Single      'Parsed vertex (x, y, z)
        Dim i As Integer, j As Integer
        Dim l As Integer = Len(z)

        ' Get the z
        For i = l - 1 To 1 Step -1
            If Mid(z, i, 1) = " " Then
                zz = CSng(Val(Mid(z, i, l)))
                j = i - 1
                Exit For
            End If
        Next
        ' Get the y
        For i = j - 1 To 1 Step -1
            If Mid(z, i, 1) = " " Then
                y = CSng(Val(Mid(z, i, j - i + 1)))
                j = i - 1
                Exit For
            End If
        Next
        ' Get the x
        For i = j - 1 To 1 Step -1
            If Mid(z, i, 1) = " " Then
                x = CSng(Val(Mid(z, i, j - i + 1)))
                Exit For
            End If
        Next

        'Add normal to list
        Dim V As New Vector3(x, y, zz)
        NormalList.Add(V)
    End Sub

#End Region

    'STL BINARY FILE READER ---------------------------------------------------
#Region "Access Binary files"

    'Read STL binary file format
    Private Function ReadSTLBinary() As Boolean
        Dim bProgress As Single                         'Progress count
        Const singlePcnt As Single = 100.0F

        Dim br As BinaryReader = Nothing
        Try
            Dim sHeader(79) As Byte                     'Model name text
            Dim fs As New FileStream(Me._StlFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            br = New BinaryReader(fs)

            ' Extract the model name
            _StlModelName = "-"
            sHeader = br.ReadBytes(80)                  'Binary files have no name

            ' The count is stored unsigned. A value above Integer.MaxValue makes CInt throw, and
            ' the read fails with an exception.
            Dim facetCount As Integer = CInt(br.ReadUInt32())

            Dim attribCount As UInt16                   'Attribute byte count
            ' A count of zero gives an infinite step rather than an error. The loop is skipped and
            ' the read still returns True with empty lists.
            Dim stepPcnt As Single = singlePcnt / facetCount

            'Facets the file can actually hold (84 byte header, 50 bytes per facet)
            Dim maxFacets As Long = Math.Max(0L, (fs.Length - 84L) \ 50L)
            Dim capFacets As Integer = CInt(Math.Min(CLng(facetCount), maxFacets))

            'Resize storage arrays for speed
            NormalList.Capacity = capFacets
            IndexList.Capacity = capFacets * 3
            If Not _CompactMode Then
                VertexList.Capacity = capFacets * 3
            Else
                VertexList.Capacity = capFacets
            End If

            ' Each record is 50 bytes: twelve little-endian Singles (normal, then three vertices)
            ' and a UInt16 attribute field.
            Dim n As Vector3                            'Normal (x,y,z)
            Dim v1 As Vector3, v2 As Vector3, v3 As Vector3 'Vertices (x3)
            Dim vi1 As Integer, vi2 As Integer, vi3 As Integer 'Indices

            'Read each facet and add to collection
            For i As Integer = 1 To facetCount
                'Get facet normal and vertex
                'Binary read will automatically increment the pointer
                'as it reads the x, y, z coordinates for each value
                n.X = br.ReadSingle()
                n.Y = br.ReadSingle()
                n.Z = br.ReadSingle()

                v1.X = br.ReadSingle()
                v1.Y = br.ReadSingle()
                v1.Z = br.ReadSingle()

                v2.X = br.ReadSingle()
                v2.Y = br.ReadSingle()
                v2.Z = br.ReadSingle()

                v3.X = br.ReadSingle()
                v3.Y = br.ReadSingle()
                v3.Z = br.ReadSingle()

                ' Read only to move on to the next record. The value is discarded and written back
                ' as zero.
                attribCount = br.ReadUInt16()           'Get attribute byte count

                'Create facet and store in array
                'Verify indexes (do not store lines or points as facets)
                vi1 = BinToVertex(v1)
                vi2 = BinToVertex(v2)
                ' Without compact mode every call adds a new vertex, so the three indices always
                ' differ and no facet is dropped. Only merged duplicates can repeat an index.
                ' Vertices a and b stay in VertexList even when the facet is dropped.
                If Not (vi1 = vi2) Then
                    vi3 = BinToVertex(v3)
                    If Not (vi3 = vi1) And Not (vi3 = vi2) Then
                        ' No match found ... add to index and normal list
                        NormalList.Add(n)
                        IndexList.Add(vi1)
                        IndexList.Add(vi2)
                        IndexList.Add(vi3)
                    End If
                End If

                ' Increment progress bar count
                bProgress += stepPcnt

                If (i Mod 1000) = 0 Then
                    Application.DoEvents()
                End If
            Next i

            br.Close()
            Return True

        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.Exception
            Console.WriteLine("STLReader.ReadSTLBinary: Error: " & ex.ToString)
            Return False
        Finally
            If br IsNot Nothing Then br.Dispose()
        End Try
    End Function

    'Convert a vertice in a binary file to a Vertex object
    'returns index to found or new vertex
    Private Function BinToVertex(ByVal v As Vector3) As Integer
        If _CompactMode Then                            'In compact mode merge duplicates
            Dim i As Integer
            For i = 1 To _VertexNum
                If VertexList(_VertexNum - i) = v Then  'Vertex found, return index
                    Return _VertexNum - i
                End If
            Next
        End If

        'New vertex, add to list and return index
        VertexList.Add(v)                               'Add to list
        _VertexNum += 1

        ' Update the model metrics
        If v.X < _Metrics.MinX Then
            _Metrics.MinX = v.X
        End If
        If v.X > _Metrics.MaxX Then
            _Metrics.MaxX = v.X
        End If
        If v.Y < _Metrics.MinY Then
            _Metrics.MinY = v.Y
        End If
        If v.Y > _Metrics.MaxY Then
            _Metrics.MaxY = v.Y
        End If
        If v.Z < _Metrics.MinZ Then
            _Metrics.MinZ = v.Z
        End If
        If v.Z > _Metrics.MaxZ Then
            _Metrics.MaxZ = v.Z
        End If

        Return _VertexNum - 1                           'Return index
    End Function

#End Region

    'STL FILE WRITER TO ASCII FORMAT
#Region "Write ASCII STL File"
    ''' <summary>
    ''' Writes the name "MODEL" rather than the loaded name. Needs IsValid and one normal per facet.
    ''' </summary>
    Protected Function WriteBackAscii(ByVal target As String) As Boolean
        'Write STL back to an ASCII file (inefficient use of space
        '- the file will be 2-3 times bigger than required -- why bother?)
        _LastError = EngineResultType.EngineResult.OK

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound
            Console.WriteLine("STLReader.WriteBackAscii: No data found.")
            Return False
        End If

        Dim dScript As String                           'Model write string script
        Const dummyName As String = "MODEL"

        'Open file for writing in ASCII format
        '-------------------------------------
        Dim sw As StreamWriter = Nothing
        Try
            Dim fs As New FileStream(target, FileMode.Create, FileAccess.Write, FileShare.None)
            sw = New StreamWriter(fs)

            sw.WriteLine("solid " & dummyName)          'Model name

            Dim i As Integer = 0                        'Index offset
            Dim ii1 As Integer                          'Indices
            Dim ii2 As Integer
            Dim ii3 As Integer

            Dim v As Vector3                            'Normal to write
            Dim x As Single                             'Values to write (float)
            Dim y As Single
            Dim z As Single

            ' en-US fixes '.' as the decimal point. For example, 1.5 is written as 1.500000e+000,
            ' which Val parses back.
            Dim cEn As New CultureInfo("en-US")         'Apply US culture to write values

            'Write each facet to file in ASCII form
            '--------------------------------------
            Dim subi As Integer = IndexList.Count \ 3
            For j As Integer = 1 To subi
                ii1 = IndexList(i)                      'Get indices for each facet
                ii2 = IndexList(i + 1)
                ii3 = IndexList(i + 2)

                v = NormalList(j - 1)                   'Write the normal (normal number matches triangle number)
                dScript = String.Format(cEn, "{0} {1:0.000000e+000} {2:0.000000e+000} {3:0.000000e+000}", "   facet normal", v.X, v.Y, v.Z)
                sw.WriteLine(dScript)
                sw.WriteLine("      outer loop")

                'Write the first vertice
                x = CSng(VertexList(ii1).X)
                y = CSng(VertexList(ii1).Y)
                z = CSng(VertexList(ii1).Z)
                dScript = String.Format(cEn, "{0} {1:0.000000e+000} {2:0.000000e+000} {3:0.000000e+000}", "         vertex", x, y, z)
                sw.WriteLine(dScript)

                'Write second vertice
                x = CSng(VertexList(ii2).X)
                y = CSng(VertexList(ii2).Y)
                z = CSng(VertexList(ii2).Z)
                dScript = String.Format(cEn, "{0} {1:0.000000e+000} {2:0.000000e+000} {3:0.000000e+000}", "         vertex", x, y, z)
                sw.WriteLine(dScript)

                'Write third vertice
                x = CSng(VertexList(ii3).X)
                y = CSng(VertexList(ii3).Y)
                z = CSng(VertexList(ii3).Z)
                dScript = String.Format(cEn, "{0} {1:0.000000e+000} {2:0.000000e+000} {3:0.000000e+000}", "         vertex", x, y, z)
                sw.WriteLine(dScript)

                sw.WriteLine("      endloop")
                sw.WriteLine("   endfacet")

                i += 3                                  'Increment index
            Next
            sw.WriteLine("endsolid " & dummyName)

            sw.Close()
            Return True

        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.Exception
            Console.WriteLine("STLReader.WriteBackAscii: Error: " & ex.ToString)
            Return False
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
    End Function

#End Region

    'STL FILE WRITER TO BINARY FORMAT
#Region "Write Binary STL File"
    Protected Function WriteBackBinary(ByVal target As String) As Boolean
        'Write STL back as a binary file (more efficient and typically 50% smaller in size)
        _LastError = EngineResultType.EngineResult.OK

        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound
            Console.WriteLine("STLReader.WriteBackBinary: No data found.")
            Return False
        End If

        'File stream header (to be written)
        Dim br As BinaryWriter = Nothing
        Try
            Dim fs As New FileStream(target, FileMode.Create, FileAccess.Write, FileShare.None)
            br = New BinaryWriter(fs)

            ' The 80-byte header is left all zero, so the file never starts with "solid" and is
            ' read back as binary.
            Dim hFile(79) As Byte                               'File text name
            Dim tCount As UInt32                                'Triangle count
            Dim aCount As UInt16 = 0                            'Attribute count (0)
            Dim i As Integer = 0                                'Index count
            Dim ii1 As Integer                                  'Indices
            Dim ii2 As Integer
            Dim ii3 As Integer

            Dim v As Vector3                                    'Normal to write
            ' The file is 84 + 50 × facets bytes. For example, 10 facets give 584 bytes.
            tCount = CUInt(IndexList.Count \ 3)

            'Write header
            br.Write(hFile, 0, 80)                              'Write 80 byte header
            br.Write(tCount)                                    'Write triangle count (4 bytes)

            'Write each facet to file
            '------------------------
            Dim subi As Integer = IndexList.Count \ 3
            For j As Integer = 1 To subi
                ii1 = IndexList(i)                  'Get indices for each facet
                ii2 = IndexList(i + 1)
                ii3 = IndexList(i + 2)

                v = NormalList(j - 1)               'Write the normal (normal number matches the triangle number)
                br.Write(v.X)                       'MUST use Single type
                br.Write(v.Y)
                br.Write(v.Z)

                'Write the first vertice
                br.Write(VertexList(ii1).X)         'MUST use Single type
                br.Write(VertexList(ii1).Y)
                br.Write(VertexList(ii1).Z)

                'Write second vertice
                br.Write(VertexList(ii2).X)         'MUST use Single type
                br.Write(VertexList(ii2).Y)
                br.Write(VertexList(ii2).Z)

                'Write third vertice
                br.Write(VertexList(ii3).X)         'MUST use Single type
                br.Write(VertexList(ii3).Y)
                br.Write(VertexList(ii3).Z)

                br.Write(aCount)                    'Attribute count (2 bytes)

                i += 3                              'Increment index
            Next
            br.Close()
            Return True

        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.Exception
            Console.WriteLine("STLReader.WriteBackBinary: Error: " & ex.ToString)
            Return False
        Finally
            If br IsNot Nothing Then br.Dispose()
        End Try
    End Function

#End Region

End Class
