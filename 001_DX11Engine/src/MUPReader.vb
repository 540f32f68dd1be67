' Parses a line-based text model file into protected fields that derived classes read after
' loading. The file is made of marker lines such as $NGR, $EKN, $COOR, $ZOOM, $ZOOM_DX11, $MARKUP
' and -ENDE-. A derived class calls ReadMUPFile, which records file facts and runs ReadMUPAscii to
' scan the file block by block. It then checks that at least one group exists and that all groups
' share one element type, sets the bounding-box size and centre, and marks the data valid.
' ReadMUPAscii fills the group table, the per-element vertex triples with their group start
' offsets, the vertex list with running extremes, and the view and markup blocks. GetVertices,
' GetColors and Description return real data only once IsValid is true; failures go to LastError
' and to an internal code that ErrorDescription turns into English or German text.
Imports System.IO
Imports SlimDX
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports System.Math

''' <summary>
''' MupReader Class<para />
''' Reads a MUP file
''' </summary>
''' <remarks></remarks>
Public MustInherit Class MUPReader

#Region "Markup Structs"

    ''' <summary>
    ''' Counts from the $NGR header. Nel is the number of element rows later read in $EKN, and Ngrup
    ''' is the number of group rows and the length of NGRData.
    ''' </summary>
    Protected Structure ValdezoNgrHeader
        Dim Nel As Integer
        Dim Ngrup As Integer
    End Structure

    ''' <summary>
    ''' One $NGR group row as stored by ReadMUPAscii: Field1 vertices per element, Field2 the Nek
    ''' value, Field3 the type id (60 or 501), Field4 always 1, Field5 the material law id, and
    ''' Field6 a packed RGB integer that GetColors decodes.
    ''' </summary>
    Protected Structure ValdezoGroupItem
        Dim Field1 As Integer
        Dim Field2 As Integer
        Dim Field3 As Integer
        Dim Field4 As Integer
        Dim Field5 As Integer
        Dim Field6 As Integer

    End Structure

    ''' <summary>
    ''' One $EKN row: three zero-based indices into COORData, converted from the file's one-based
    ''' node numbers.
    ''' </summary>
    Protected Structure ValdezoSHEL3
        Dim ek1 As Integer
        Dim ek2 As Integer
        Dim ek3 As Integer
    End Structure

    ''' <summary>
    ''' Filled from the three $COOR header lines; only Neck coordinate rows are read, with Nkp used
    ''' instead when Neck is zero.
    ''' </summary>
    Protected Structure ValdezoCoorHeader
        Dim Nkp As Integer     'Sum of nodes
        Dim Neck_nur_fem As Integer  'Sum of nodes / curved elements only
        Dim Neck As Integer    'Sum of nodes  / only used nodes
    End Structure

    ''' <summary>
    ''' Built only by GetElementType; a Typ of 0 marks an unrecognised type name.
    ''' </summary>
    Protected Structure ValdezoElementType
        Dim Txt As String   'Element-Texting (SHEL3, LINE2, ...)
        Dim Typ As Short    'Type format $NGR
        Dim Nek As Short    'Number of curvature elements
        Dim Val As Short    'Number of vertices
    End Structure

    ''' <summary>
    ''' Filled from the twelve lines after $ZOOM_DX11, one value per line in field order.
    ''' </summary>
    Protected Structure ValdezoZoom11Data
        Dim Field01 As Single ' ROTATION X
        Dim Field02 As Single ' ROTATION Y
        Dim Field03 As Single ' ROTATION Z
        Dim Field04 As Single ' verschiebung X, translate
        Dim Field05 As Single ' verschiebung Y, translate
        Dim Field06 As Single ' verschiebung Z, translate
        Dim Field07 As Single ' ScaleX >1 = Range Zoom out  < 1 = Range Zoom IN
        Dim Field08 As Single ' ScaleY >1 = Range Zoom out  < 1 = Range Zoom IN
        Dim Field09 As Single ' ScaleZ >1 = Range Zoom out  < 1 = Range Zoom IN
        Dim Field10 As Single ' Shear 1
        Dim Field11 As Single ' Shear 2
        Dim Field12 As Single ' Shear 3
    End Structure

    ''' <summary>
    ''' Filled from $ZOOM: the first six values are always read, the flag and factor values only
    ''' when the lines after them match the expected prefixes.
    ''' </summary>
    Protected Structure ValdezoZoomData
        Dim AngleX As Single ' ROTATION ACHSE X
        Dim AngleY As Single ' ROTATION ACHSE Y
        Dim AngleZ As Single ' ROTATION ACHSE Z
        Dim Xdistance As Single  'VERSCHIEBUNG X
        Dim Ydistance As Single ' VERSCHIEBUNG Y
        Dim Zdistance As Single
        Dim Bela_darstellen As Integer
        Dim Rand_darstellen As Integer
        Dim Knotenlast_faktor As Single
        Dim Randbedingungen_faktor As Single
        Dim Knotenpunkt_faktor As Single
        Dim Kanten_darstellen As Integer
    End Structure

    Protected Structure ValdezoMarkupHeader
        Dim Markups As Integer
    End Structure

    ''' <summary>
    ''' Each markup entry is eight raw lines kept as text without parsing.
    ''' </summary>
    Protected Structure ValdezoMarkupItem
        Dim Field1 As String
        Dim Field2 As String
        Dim Field3 As String
        Dim Field4 As String
        Dim Field5 As String
        Dim Field6 As String
        Dim Field7 As String
        Dim Field8 As String
    End Structure

#End Region

#Region "Read-only Components/Properties"

    ''' <summary>
    ''' Block data filled by ReadMUPAscii; derived classes read these fields directly after
    ''' ReadMUPFile.
    ''' </summary>
    Protected NGRHeader As ValdezoNgrHeader
    Protected NGRData() As ValdezoGroupItem
    Protected EKNData As List(Of ValdezoSHEL3)
    ''' <summary>
    ''' Holds one entry per change of group number in $EKN plus a final entry equal to Nel, so group
    ''' k covers rows EKNOffset(k) up to EKNOffset(k+1) minus one.
    ''' </summary>
    Protected EKNOffset As List(Of Integer)  ' Start indices of each element group
    Protected COORHeader As ValdezoCoorHeader
    Protected COORData As List(Of Vector3)
    Protected MARKUPHeader As ValdezoMarkupHeader
    Protected MARKUPData() As ValdezoMarkupItem
    Protected ZOOMData As ValdezoZoomData
    Protected ZOOM11Data As ValdezoZoom11Data

    Public ReadOnly Property FileName() As String
        Get
            Return _MupFileName
        End Get
    End Property

    Public ReadOnly Property FileSize() As Long
        Get
            Return _MupFileSize
        End Get
    End Property

    Public ReadOnly Property FileDate() As Date
        Get
            Return _MupFileDate
        End Get
    End Property

    Public ReadOnly Property FileFormat() As String
        Get
            Return _MupFileFormat
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the whole text report on every read of the property.
    ''' </summary>
    Public ReadOnly Property Description As String
        Get
            Description = FileDescription()
        End Get
    End Property

    ''' <summary>
    ''' True when the first group's type id is 501 (LINE2); set during ReadMUPFile.
    ''' </summary>
    Public ReadOnly Property Is2D As Boolean
        Get
            Return _Is2D
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            Return _IsValid
        End Get
    End Property

    ''' <summary>
    ''' Counts $EKN rows, each holding three indices, not individual index values.
    ''' </summary>
    Public ReadOnly Property Indices As Integer
        Get
            Return EKNData.Count
        End Get
    End Property

    Public ReadOnly Property Vertices As Integer
        Get
            Return COORData.Count
        End Get
    End Property

    ''' <summary>
    ''' Min and max come from the $COOR rows, and size and offset are derived from them in
    ''' ReadMUPFile.
    ''' </summary>
    Public ReadOnly Property Metrics() As ModelMetrics
        Get
            Metrics = _Metrics
        End Get
    End Property

#End Region

    ''' <summary>
    ''' NoNGR, NoEKN and NoCOOR are bit values, so missing blocks combine: 1 Or 4 = 5 means no $NGR
    ''' and no $COOR. The other codes stand alone and are never combined.
    ''' </summary>
    Private Enum MUPError
        NotSet = 0
        NoNGR = 1
        NoEKN = 2
        NoCOOR = 4
        EKNbeforeNGR = 20
        ExceedsEKN = 22
        UnknownType = 30
        MixedType = 31
        WrongType = 32
        ExceedsCOOR = 40
        NoGroup = 50
    End Enum

    ''' <summary>
    ''' GetVertices and ReadMUPFile reset this to OK at their start, while GetColors only sets it on
    ''' failure, so callers check it right after the call they care about.
    ''' </summary>
    Public Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
        Protected Set(value As EngineResultType.EngineResult)
            _LastError = value
        End Set
    End Property

    Private _LastError As EngineResultType.EngineResult
    Private _MupError As MUPError           ' MUP file error code
    Private _MupErrorInfo As String         ' Additional error information
    Private _MupFileName As String          ' Name of MUP file
    Private _MupFileDate As Date            ' Date of MUP file
    Private _MupFileSize As Long            ' Size of MUP file in bytes
    Private _MupFileFormat As String        ' MUP file format (ASCII, XML ...)
    Private _Metrics As ModelMetrics        ' Model metrics
    Private _IsValid As Boolean = False     ' True if mup file could be read
    Private _Is2D As Boolean = False        ' True for 2-dimensional models

    ''' <summary>
    ''' Creates the lists up front so Indices and Vertices report 0, instead of failing, before any
    ''' file is read.
    ''' </summary>
    Public Sub New()
        COORData = New List(Of Vector3)
        EKNData = New List(Of ValdezoSHEL3)
        EKNOffset = New List(Of Integer)
        _Metrics = New ModelMetrics()
    End Sub

    ''' <summary>
    ''' Returns Colors List
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetColors() As Color()

        ' Abort if no data is available
        If Not _IsValid Then
            ' Without valid data a one-element array holding white is returned, so callers always
            ' get at least one colour.
            _LastError = EngineResultType.EngineResult.NoDataFound
            Console.WriteLine("MUPReader.GetColors: No data found.")
            Dim colorArray1(0) As Color
            colorArray1(0) = Color.White
            Return colorArray1
        End If

        Dim tmpColor As Integer
        Dim tmpR As Integer
        Dim tmpG As Integer
        Dim tmpB As Integer
        ' One colour per group, in group order.
        Dim colorArray((NGRHeader.Ngrup - 1)) As Color

        For i As Integer = 0 To NGRHeader.Ngrup - 1
            tmpColor = NGRData(i).Field6
            ' Field6 packs the colour as R*65536 + G*256 + B, and Int floors each quotient;
            ' 16744448 gives R = 255, then (16744448 - 16711680) / 256 = 128 for G, and B = 0.
            tmpR = Int(tmpColor / 65536)                           ' Red part
            tmpG = Int((tmpColor - (65536 * tmpR)) / 256)          ' Green part
            tmpB = tmpColor - ((65536 * tmpR) + (256 * tmpG))      ' Blue part
            ' Color.FromArgb needs each part in 0 to 255, which holds for Field6 values from 0 to
            ' 16777215.
            colorArray(i) = Color.FromArgb(tmpR, tmpG, tmpB)
        Next

        Return colorArray
    End Function

    ''' <summary>
    ''' Returns Vertices List
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVertices() As Vector3()
        ' Reset first so a successful call reports OK even after an earlier failure.
        _LastError = EngineResultType.EngineResult.OK

        ' Abort if no data is available
        If Not _IsValid Then
            _LastError = EngineResultType.EngineResult.NoDataFound
            Console.WriteLine("MUPReader.GetVertices: No data found.")
            ' The placeholder holds one default vector at the origin, so callers never receive an
            ' empty array.
            Dim vectorArray(0) As Vector3
            Return vectorArray
        End If

        ' Returns a new array in file order, which is the order the zero-based EKNData indices
        ' refer to.
        Return COORData.ToArray
    End Function

    ''' <summary>
    ''' Loads the file named by source and leaves IsValid true only when parsing and the checks
    ''' below all pass; each failure sets LastError and returns early.
    ''' </summary>
    Protected Sub ReadMUPFile(ByVal source As String)
        _LastError = EngineResultType.EngineResult.OK

        _MupFileName = source

        Dim mupFile As New FileInfo(_MupFileName)

        ' A missing file returns before IsValid, Is2D and the error code are reset.
        If Not mupFile.Exists Then
            _LastError = EngineResultType.EngineResult.FileNotFound
            Exit Sub
        End If

        _IsValid = False
        _Is2D = False

        _MupError = MUPError.NotSet
        _MupErrorInfo = ""

        _MupFileSize = mupFile.Length
        _MupFileDate = mupFile.LastWriteTime
        ' Only the ASCII format is read, so the format text is fixed here.
        _MupFileFormat = "ASCII"

        Dim result As Boolean = ReadMUPAscii()

        If Not result Then
            ' NotSet here means ReadMUPAscii failed by exception, so the Exception result it
            ' already stored is kept. UnknownType maps to unsupported, and every other code maps
            ' to invalid format.
            Select Case _MupError
                Case MUPError.NotSet
                Case MUPError.UnknownType
                    _LastError = EngineResultType.EngineResult.UnsupportedFileFormat
                Case Else
                    _LastError = EngineResultType.EngineResult.InvalidFileFormat
            End Select
            Exit Sub
        End If

        ' An $NGR block that declares zero groups leaves an empty array and is rejected here.
        If NGRData.Length = 0 Then
            _MupError = MUPError.NoGroup
            _LastError = EngineResultType.EngineResult.InvalidFileFormat
            Exit Sub
        End If

        ' NGRData holds at least one group at this point.
        Dim elementType As Integer = NGRData(0).Field3

        ' Set 2D dimension flag (LINE2)
        If elementType = 501 Then _Is2D = True

        ' Check for single element type
        For i As Integer = 1 To NGRData.Length - 1
            ' Every group must match the first group's type id; one differing group rejects the
            ' whole file as unsupported.
            If NGRData(i).Field3 <> elementType Then
                _MupError = MUPError.MixedType
                _LastError = EngineResultType.EngineResult.UnsupportedFileFormat
                Exit Sub
            End If
        Next

        ' Size is the distance between the extremes and offset is their midpoint; MinX = -2 and
        ' MaxX = 6 give DimX = 8 and OffX = 2.
        _Metrics.DimX = Abs(_Metrics.MinX - _Metrics.MaxX)
        _Metrics.DimY = Abs(_Metrics.MinY - _Metrics.MaxY)
        _Metrics.DimZ = Abs(_Metrics.MinZ - _Metrics.MaxZ)
        _Metrics.OffX = (_Metrics.MinX + _Metrics.MaxX) / 2
        _Metrics.OffY = (_Metrics.MinY + _Metrics.MaxY) / 2
        _Metrics.OffZ = (_Metrics.MinZ + _Metrics.MaxZ) / 2

        ' Set last, so IsValid is true only when every step above succeeded.
        _IsValid = True
    End Sub

    ''' <summary>
    ''' Builds the message for the current _MupError. Language 1 gives English and any other value
    ''' gives German, and each text includes the numeric code.
    ''' </summary>
    Protected Function ErrorDescription(ByVal language As Integer) As String

        Select Case _MupError
            Case MUPError.NoNGR
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & "." & vbNewLine _
                            & "The entry $NGR was not found."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & "." & vbNewLine _
                            & "Der Eintrag $NGR wurde nicht gefunden."
                End Select
            Case MUPError.NoEKN
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & "." & vbNewLine _
                            & "The entry $EKN was not found."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & "." & vbNewLine _
                            & "Der Eintrag $EKN wurde nicht gefunden."
                End Select
            ' The combined cases match the bit sums made in ReadMUPAscii: 3, 5, 6 and 7.
            Case MUPError.NoNGR Or MUPError.NoEKN
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & "." & vbNewLine _
                            & "The entries $NGR and $EKN were not found."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & "." & vbNewLine _
                            & "Die Einträge $NGR und $EKN wurden nicht gefunden."
                End Select
            Case MUPError.NoCOOR
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & "." & vbNewLine _
                            & "The entry $COOR was not found."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & "." & vbNewLine _
                            & "Der Eintrag $COOR wurde nicht gefunden."
                End Select
            Case MUPError.NoNGR Or MUPError.NoCOOR
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & "." & vbNewLine _
                            & "The entries $NGR and $COOR were not found."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & "." & vbNewLine _
                            & "Die Einträge $NGR und $COOR wurden nicht gefunden."
                End Select
            Case MUPError.NoEKN Or MUPError.NoCOOR
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & "." & vbNewLine _
                            & "The entries $EKN and $COOR were not found."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & "." & vbNewLine _
                            & "Die Einträge $EKN und $COOR wurden nicht gefunden."
                End Select
            Case MUPError.NoNGR Or MUPError.NoEKN Or MUPError.NoCOOR
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & "." & vbNewLine _
                            & "The entries $NGR, $EKN and $COOR were not found."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & "." & vbNewLine _
                            & "Die Einträge $NGR, $EKN und $COOR wurden nicht gefunden."
                End Select
            Case MUPError.EKNbeforeNGR
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & ". Reading $EKN before $NGR." & vbNewLine _
                            & "The entry $NGR is either missing or placed after $EKN."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & ". Einlesen von $EKN vor $NGR." & vbNewLine _
                            & "Es it entweder kein $NGR Block vorhanden oder $NGR folgt auf §EKN."
                End Select
            Case MUPError.ExceedsEKN
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & ". Overflow in $EKN." & vbNewLine
                        ' The number in this text comes from _MupErrorInfo.
                        ErrorDescription = ErrorDescription & "Element types with more than " & _MupErrorInfo & " vertices are not supported."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & ". Feldüberlauf in $EKN." & vbNewLine
                        ErrorDescription = ErrorDescription & "Es können nur Elementtypen mit bis zu " & _MupErrorInfo & " Eckpunkten verwendet werden."
                End Select
            Case MUPError.UnknownType
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & ". Unknown element type." & vbNewLine
                        ' For UnknownType, _MupErrorInfo holds the trimmed type text from the $NGR
                        ' row that stopped the read.
                        ErrorDescription = ErrorDescription & "The element type " & _MupErrorInfo & " was not recognized."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & ". Unbekannter Elementtyp." & vbNewLine
                        ErrorDescription = ErrorDescription & "Der Elementtyp " & _MupErrorInfo & " wurde nicht erkannt."
                End Select
            Case MUPError.MixedType
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & ". Mixed element type." & vbNewLine
                        ErrorDescription = ErrorDescription & "This program version only supports files with one element type."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & ". Gemischter Elementtyp." & vbNewLine
                        ErrorDescription = ErrorDescription & "Diese Programmversion unterstützt nur Dateien mit einheitlichem Elementtyp."
                End Select
            Case MUPError.WrongType
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & ". Wrong element type." & vbNewLine
                        ' RTrim removes trailing spaces from _MupErrorInfo before it is inserted.
                        ErrorDescription = ErrorDescription & "The found data does not match the " & RTrim(_MupErrorInfo) & " element type."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & ". Falscher Elementtyp." & vbNewLine
                        ErrorDescription = ErrorDescription & "Die gefundenen Daten entsprechen nicht dem " & RTrim(_MupErrorInfo) & " Elementtyp."
                End Select
            Case MUPError.NoGroup
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & ". Missing group specifier." & vbNewLine
                        ErrorDescription = ErrorDescription & "An element was found that does not belong to any group."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & ". Fehlende Gruppenzuweisung." & vbNewLine
                        ErrorDescription = ErrorDescription & "Es wurde ein Element gefunden, das zu keiner Gruppe gehört."
                End Select
            ' Codes without their own text, including NotSet (0), get only the generic line with
            ' the number.
            Case Else
                Select Case language
                    Case 1
                        ErrorDescription = "Invalid file format: Error " & _MupError & "."
                    Case Else
                        ErrorDescription = "Ungültiges Dateiformat: Fehler " & _MupError & "."
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Builds a multi-line report of file facts and, when the data is valid, of counts and metrics;
    ''' each call produces a fresh string.
    ''' </summary>
    Protected Function FileDescription() As String
        Dim result As New StringBuilder()
        Dim divider As String = "============================================================"
        result.AppendLine(divider)

        result.AppendLine("")
        result.AppendLine("File name:    " & Path.GetFileName(_MupFileName))
        result.AppendLine("File size:    " & _MupFileSize.ToString)
        result.AppendLine("File date:    " & _MupFileDate.ToShortDateString)
        result.AppendLine("File time:    " & _MupFileDate.ToShortTimeString)
        result.AppendLine("File format:  " & _MupFileFormat)
        result.AppendLine("")

        ' After a failed read only the file facts are shown.
        If (Not _IsValid) Then
            result.AppendLine("There were errors while reading the file.")
            result.AppendLine("")
            result.AppendLine(divider)
            Return result.ToString()
        End If
        result.AppendLine(divider)
        result.AppendLine("Model Data")
        result.AppendLine(divider)
        result.AppendLine("")

        ' The 3D branch reports all three axes; the 2D branch drops the Z values and counts lines
        ' instead of facets.
        If Not _Is2D Then
            result.AppendLine("Type:         3D")
            result.AppendLine("Groups:       " & NGRData.Count.ToString)
            result.AppendLine("Indices:      " & EKNData.Count)
            result.AppendLine("Vertices:     " & COORData.Count.ToString)
            result.AppendLine("Facets:       " & EKNData.Count \ 3)
            result.AppendLine("")
            result.AppendLine(divider)
            result.AppendLine("Model Metrics")
            result.AppendLine(divider)
            result.AppendLine("")
            result.AppendLine("Minimum X:    " & _Metrics.MinX.ToString)
            result.AppendLine("Minimum Y:    " & _Metrics.MinY.ToString)
            result.AppendLine("Minimum Z:    " & _Metrics.MinZ.ToString)
            result.AppendLine("")
            result.AppendLine("Maximum X:    " & _Metrics.MaxX.ToString)
            result.AppendLine("Maximum Y:    " & _Metrics.MaxY.ToString)
            result.AppendLine("Maximum Z:    " & _Metrics.MaxZ.ToString)
            result.AppendLine("")
            result.AppendLine("Dimension X:  " & _Metrics.DimX.ToString)
            result.AppendLine("Dimension Y:  " & _Metrics.DimY.ToString)
            result.AppendLine("Dimension Z:  " & _Metrics.DimZ.ToString)
            result.AppendLine("")
            result.AppendLine("Offset X:     " & _Metrics.OffX.ToString)
            result.AppendLine("Offset Y:     " & _Metrics.OffY.ToString)
            result.AppendLine("Offset Z:     " & _Metrics.OffZ.ToString)
            result.AppendLine("")
            result.AppendLine(divider)
        Else
            result.AppendLine("Type:         2D")
            result.AppendLine("Groups:       " & NGRData.Count.ToString)
            result.AppendLine("Indices:      " & EKNData.Count)
            result.AppendLine("Vertices:     " & COORData.Count.ToString)
            result.AppendLine("Lines:        " & EKNData.Count \ 2)
            result.AppendLine("")
            result.AppendLine(divider)
            result.AppendLine("Model Metrics")
            result.AppendLine(divider)
            result.AppendLine("")
            result.AppendLine("Minimum X:    " & _Metrics.MinX.ToString)
            result.AppendLine("Minimum Y:    " & _Metrics.MinY.ToString)
            result.AppendLine("")
            result.AppendLine("Maximum X:    " & _Metrics.MaxX.ToString)
            result.AppendLine("Maximum Y:    " & _Metrics.MaxY.ToString)
            result.AppendLine("")
            result.AppendLine("Dimension X:  " & _Metrics.DimX.ToString)
            result.AppendLine("Dimension Y:  " & _Metrics.DimY.ToString)
            result.AppendLine("")
            result.AppendLine("Offset X:     " & _Metrics.OffX.ToString)
            result.AppendLine("Offset Y:     " & _Metrics.OffY.ToString)
            result.AppendLine("")
            result.AppendLine(divider)
        End If

        Return result.ToString()

    End Function

    ''' <summary>
    ''' Reads a MUP file in ASCII format
    ''' </summary>
    ''' <returns>True if file was successfully read, false otherwise</returns>
    ''' <remarks></remarks>
    Private Function ReadMUPAscii() As Boolean
        Dim fs As FileStream
        Dim reader As StreamReader = Nothing

        Dim mupLine As String
        ' Holds a line already read inside $ZOOM that turned out not to belong there, so the next
        ' loop pass tests it as a marker instead of reading a new line.
        Dim pendingLine As String = Nothing
        Dim mupProgress As Single
        Dim tempSingle As Single

        Dim errorCode As Integer
        ' Each flag records that its block was seen; the three required ones decide the
        ' missing-block error after the loop.
        Dim blockNGR As Boolean = False
        Dim blockEKN As Boolean = False
        Dim blockCOOR As Boolean = False
        Dim blockMarkup As Boolean = False
        Dim blockZoom As Boolean = False
        Dim blockZoom11 As Boolean = False

        Dim tempTyp As String
        Dim tempMat As String
        Dim tempFarbe As String
        Dim cou1 As Integer
        Dim shel3 As New ValdezoSHEL3
        Dim shel3Nnum As Integer
        ' Group number of the previous $EKN row; starting at 0 makes the first row with a group
        ' number above 0 open a group at offset 0.
        Dim shel3End As Integer = 0
        Dim elementType As ValdezoElementType
        Dim groupIndex As Integer

        Dim coorX As Single
        Dim coorY As Single
        Dim coorZ As Single


        Try
            fs = New FileStream(_MupFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            reader = New StreamReader(fs)
            ' The loop runs while a handed-back line is waiting or the stream still has lines.
            Do While pendingLine IsNot Nothing OrElse Not reader.EndOfStream
                If pendingLine IsNot Nothing Then
                    mupLine = pendingLine
                    pendingLine = Nothing
                Else
                    mupLine = reader.ReadLine
                End If

                ' A marker must match a whole line exactly. Any other line is skipped, and -ENDE-
                ' stops the scan.
                Select Case mupLine

                    Case "$NGR"           ' Gruppendeklaration
                        blockNGR = True
                        ' Header lines are found by their label, and Val reads the number after
                        ' it, stopping at the first non-numeric text.
                        mupLine = reader.ReadLine   'Z1
                        ' ELEMENTE: is nine characters, so starting 10 after its position skips
                        ' the label and one more character. If the label is missing, InStr gives 0
                        ' and reading starts at column 10.
                        NGRHeader.Nel = Val(Mid(mupLine, InStr(mupLine, "ELEMENTE:") + 10))
                        mupLine = reader.ReadLine  'Z2
                        ' ELEMENTGRUPPEN: is fifteen characters, so here reading starts right
                        ' after the colon.
                        NGRHeader.Ngrup = Val(Mid(mupLine, InStr(mupLine, "ELEMENTGRUPPEN:") + 15))
                        ' An Ngrup of 0 gives an empty array, which ReadMUPFile rejects.
                        ReDim NGRData(NGRHeader.Ngrup - 1)
                        mupLine = reader.ReadLine   'Z3
                        ' The two lines after the counts are skipped without checks.
                        mupLine = reader.ReadLine   'Z4

                        For groupIndex = 1 To NGRHeader.Ngrup
                            mupLine = reader.ReadLine

                            ' Fixed one-based columns: type from 24 for 8 characters, material
                            ' from 37 for 16, and colour from 57 for 15.
                            tempTyp = Trim(Mid(mupLine, 24, 8))
                            tempMat = Trim(Mid(mupLine, 37, 16))
                            tempFarbe = Trim(Mid(mupLine, 57, 15))

                            elementType = GetElementType(tempTyp)

                            ' Cancel reading process if unknown element type is encountered
                            If elementType.Typ = 0 Then
                                ' The first unknown type stops the whole read; the reader is
                                ' closed and the type text is kept for ErrorDescription.
                                _MupError = MUPError.UnknownType
                                _MupErrorInfo = tempTyp
                                reader.Close()
                                Return False
                            End If

                            ' Row n of the block becomes NGRData(n - 1), with the element type
                            ' table values copied into the first three fields.
                            NGRData(groupIndex - 1).Field1 = elementType.Val
                            NGRData(groupIndex - 1).Field2 = elementType.Nek
                            NGRData(groupIndex - 1).Field3 = elementType.Typ
                            NGRData(groupIndex - 1).Field4 = 1
                            NGRData(groupIndex - 1).Field5 = GetMaterialLaw(tempMat)
                            ' The colour text is read as a number; GetColors later splits it into
                            ' RGB parts.
                            NGRData(groupIndex - 1).Field6 = Val(tempFarbe)

                        Next

                    Case "$EKN"          'Facetten
                        blockEKN = True

                        ' $EKN needs Nel from $NGR, so $NGR must come first in the file.
                        If Not blockNGR Then
                            _MupError = MUPError.EKNbeforeNGR
                            reader.Close()
                            Return False
                        End If

                        tempSingle = 50.0F / NGRHeader.Nel
                        ' Two header lines are skipped before the element rows.
                        mupLine = reader.ReadLine   'G1
                        mupLine = reader.ReadLine   'G2

                        ' Exactly Nel rows are read, however many groups $NGR declared.
                        For cou1 = 1 To NGRHeader.Nel
                            mupLine = reader.ReadLine

                            ' The group number is at column 7, width 4. A change from the previous
                            ' row records the current zero-based row index as a group start, so
                            ' group numbers 1, 1, 2 add starts 0 and 2.
                            shel3Nnum = Val(Mid(mupLine, 7, 4))
                            If shel3Nnum <> shel3End Then
                                EKNOffset.Add(cou1 - 1)
                                shel3End = shel3Nnum
                            End If
                            ' Node numbers at columns 12, 19 and 26, width 6, are one-based in the
                            ' file; subtracting 1 makes them indices into COORData, so node 1
                            ' becomes 0. All three are read even for LINE2 groups.
                            shel3.ek1 = CInt(Val(Mid(mupLine, 12, 6))) - 1      'EK 1
                            shel3.ek2 = CInt(Val(Mid(mupLine, 19, 6))) - 1      'EK 2
                            shel3.ek3 = CInt(Val(Mid(mupLine, 26, 6))) - 1      'EK 3
                            ' ValdezoSHEL3 is a structure, so Add stores a copy and the single shel3
                            ' variable can be refilled for the next row.
                            EKNData.Add(shel3)

                            mupProgress += tempSingle

                            If NGRHeader.Nel Mod 1000 = 0 Then
                                Application.DoEvents()
                            End If
                        Next

                        ' Closing entry equal to Nel, so the last group's end is found as the next
                        ' offset: starts 0 and 2 with Nel = 3 become 0, 2, 3.
                        EKNOffset.Add(NGRHeader.Nel)

                    Case "$COOR"          'Koordinaten 
                        blockCOOR = True
                        mupLine = reader.ReadLine   'D1
                        ' GESAMTKNOTEN: is 13 characters, and ECKKNOTEN: and CADKNOTEN: are 10, so
                        ' each read skips the two characters that follow its label.
                        COORHeader.Nkp = Val(Mid(mupLine, InStr(mupLine, "GESAMTKNOTEN:") + 15))
                        mupLine = reader.ReadLine    'D2
                        COORHeader.Neck_nur_fem = Val(Mid(mupLine, InStr(mupLine, "ECKKNOTEN:") + 12))
                        mupLine = reader.ReadLine    'D3
                        COORHeader.Neck = Val(Mid(mupLine, InStr(mupLine, "CADKNOTEN:") + 12))
                        ' A zero used-node count falls back to the total count, which then sets
                        ' how many coordinate rows follow.
                        If COORHeader.Neck = 0 Then
                            COORHeader.Neck = COORHeader.Nkp
                        End If
                        tempSingle = 50.0F / COORHeader.Neck
                        ' One header line is skipped before the coordinate rows.
                        mupLine = reader.ReadLine   'D4

                        For cou1 = 1 To COORHeader.Neck
                            mupLine = reader.ReadLine

                            ' Coordinates are at columns 17, 32 and 47, width 14 each, and are
                            ' stored in file order.
                            coorX = Val(Mid(mupLine, 17, 14))
                            coorY = Val(Mid(mupLine, 32, 14))
                            coorZ = Val(Mid(mupLine, 47, 14))

                            COORData.Add(New Vector3(coorX, coorY, coorZ))

                            ' Each coordinate widens the running extremes in _Metrics, which
                            ' ReadMUPFile then turns into size and offset.
                            If coorX < _Metrics.MinX Then
                                _Metrics.MinX = coorX
                            End If
                            If coorX > _Metrics.MaxX Then
                                _Metrics.MaxX = coorX
                            End If

                            If coorY < _Metrics.MinY Then
                                _Metrics.MinY = coorY
                            End If
                            If coorY > _Metrics.MaxY Then
                                _Metrics.MaxY = coorY
                            End If

                            If coorZ < _Metrics.MinZ Then
                                _Metrics.MinZ = coorZ
                            End If
                            If coorZ > _Metrics.MaxZ Then
                                _Metrics.MaxZ = coorZ
                            End If

                            ' Update progress information
                            mupProgress += tempSingle

                            If COORHeader.Neck Mod 1000 = 0 Then
                                Application.DoEvents()
                            End If
                        Next
                    ' Both $ZOOM markers need an exact line match, so $ZOOM_DX11 never falls into
                    ' the $ZOOM case.
                    Case "$ZOOM_DX11"
                        blockZoom11 = True
                        ' The DX11 block has no optional part. Exactly twelve lines are always
                        ' consumed, one value each, in the order of ValdezoZoom11Data.
                        ZOOM11Data.Field01 = Val(reader.ReadLine)  ' ANGLE X
                        ZOOM11Data.Field02 = Val(reader.ReadLine)  ' ANGLE Y
                        ZOOM11Data.Field03 = Val(reader.ReadLine)  ' ANGLE Z
                        ZOOM11Data.Field04 = Val(reader.ReadLine)  ' Translate X
                        ZOOM11Data.Field05 = Val(reader.ReadLine)  ' Translate Y
                        ZOOM11Data.Field06 = Val(reader.ReadLine)  ' Translate Z
                        ZOOM11Data.Field07 = Val(reader.ReadLine)  ' SCALE X
                        ZOOM11Data.Field08 = Val(reader.ReadLine)  ' SCALE Y
                        ZOOM11Data.Field09 = Val(reader.ReadLine)  ' SCALE Z
                        ZOOM11Data.Field10 = Val(reader.ReadLine)  ' SHEAR 1
                        ZOOM11Data.Field11 = Val(reader.ReadLine)  ' SHEAR 2
                        ZOOM11Data.Field12 = Val(reader.ReadLine)  ' SHEAR 3
                    Case "$ZOOM"
                        blockZoom = True
                        ' The first six $ZOOM values are always read, one per line.
                        ZOOMData.AngleX = Val(reader.ReadLine)  ' ANGLE X
                        ZOOMData.AngleY = Val(reader.ReadLine)  ' ANGLE Y
                        ZOOMData.AngleZ = Val(reader.ReadLine)  ' ANGLE Z
                        ZOOMData.Xdistance = Val(reader.ReadLine)  ' DISTANCE X
                        ZOOMData.Ydistance = Val(reader.ReadLine)  ' DISTANCE Y
                        ZOOMData.Zdistance = Val(reader.ReadLine)  ' DISTANCE Z
                        ' This line has already been consumed. If it is neither " 0" nor " 1" it
                        ' is handed back to the main loop to be tested as a block marker, and the
                        ' remaining optional $ZOOM values keep their earlier contents.
                        mupLine = reader.ReadLine
                        If mupLine = " 0" Or mupLine = " 1" Then
                            ZOOMData.Bela_darstellen = Val(mupLine)
                            mupLine = reader.ReadLine
                            ZOOMData.Rand_darstellen = Val(mupLine)
                            mupLine = reader.ReadLine
                            ' The factor lines are taken only when the line begins with a space
                            ' followed by 0 or a dot. Any other text ends the $ZOOM block after
                            ' the two flag lines and is handed back to the main loop.
                            If Mid(mupLine, 1, 2) = " 0" Or Mid(mupLine, 1, 2) = " ." Then
                                ZOOMData.Knotenlast_faktor = Val(mupLine)
                                mupLine = reader.ReadLine
                                ZOOMData.Randbedingungen_faktor = Val(mupLine)
                                mupLine = reader.ReadLine
                                ZOOMData.Knotenpunkt_faktor = Val(mupLine)
                                mupLine = reader.ReadLine
                                ' Kanten_darstellen is read only together with the three factors.
                                ZOOMData.Kanten_darstellen = Val(mupLine)
                            Else
                                pendingLine = mupLine
                            End If
                        Else
                            pendingLine = mupLine
                        End If
                    Case "$MARKUP"        ' Markups
                        blockMarkup = True
                        ' The line after $MARKUP holds the entry count; 0 gives an empty array and
                        ' no entries are read.
                        mupLine = reader.ReadLine
                        MARKUPHeader.Markups = Val(mupLine)
                        ReDim MARKUPData(MARKUPHeader.Markups - 1)
                        For cou1 = 0 To MARKUPHeader.Markups - 1
                            ' Eight consecutive lines make one entry, stored as text in field
                            ' order.
                            MARKUPData(cou1).Field1 = reader.ReadLine
                            MARKUPData(cou1).Field2 = reader.ReadLine
                            MARKUPData(cou1).Field3 = reader.ReadLine
                            MARKUPData(cou1).Field4 = reader.ReadLine
                            MARKUPData(cou1).Field5 = reader.ReadLine
                            MARKUPData(cou1).Field6 = reader.ReadLine
                            MARKUPData(cou1).Field7 = reader.ReadLine
                            MARKUPData(cou1).Field8 = reader.ReadLine
                        Next
                    Case "-ENDE-"
                        ' Lines after -ENDE- are never read.
                        Exit Do
                End Select
            Loop

            reader.Close()

            ' Each missing required block adds its bit; no $EKN and no $COOR give 2 Or 4 = 6,
            ' which ErrorDescription has a text for.
            If Not blockNGR Then
                errorCode = MUPError.NoNGR
            End If
            If Not blockEKN Then
                errorCode = errorCode Or MUPError.NoEKN
            End If
            If Not blockCOOR Then
                errorCode = errorCode Or MUPError.NoCOOR
            End If

            If errorCode > 0 Then
                _MupError = CType(errorCode, MUPError)
                Return False
            End If

            Return True

        Catch ex As Exception
            ' Any exception during reading or parsing ends here. If no error code was set before
            ' it, ReadMUPFile keeps this Exception result.
            _LastError = EngineResultType.EngineResult.Exception
            Console.WriteLine("MUPReader.ReadMUPAscii: Error: " & ex.ToString)
            Return False
        Finally
            ' Disposes the reader on every path, including the early returns that already closed
            ' it.
            If Not reader Is Nothing Then reader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns an ValdezoElementType struct for a given element type string
    ''' </summary>
    ''' <param name="value">Element type</param>
    ''' <returns>ValdezoElementType struct</returns>
    ''' <remarks></remarks>
    Private Function GetElementType(ByVal value As String) As ValdezoElementType
        ' Matching ignores case and surrounding spaces. SHEL3 maps to id 60 with 3 vertices and
        ' LINE2 to id 501 with 2, while anything else gives all-zero fields, whose Typ 0
        ' ReadMUPAscii treats as unknown.
        Select Case UCase(Trim(value))
            Case "SHEL3"
                Return New ValdezoElementType With {
                    .Txt = "SHEL3 ",
                    .Typ = 60,
                    .Nek = 3,
                    .Val = 3
                }
            Case "LINE2"
                Return New ValdezoElementType With {
                    .Txt = "LINE2 ",
                    .Typ = 501,
                    .Nek = 3,
                    .Val = 2
                }
            Case Else
                Return New ValdezoElementType With {
                    .Txt = "",
                    .Typ = 0,
                    .Nek = 0,
                    .Val = 0
                }
        End Select
    End Function

    ''' <summary>
    ''' Returns an ValdezoElementType struct for a given element type id
    ''' </summary>
    ''' <param name="value">Element type</param>
    ''' <returns>ValdezoElementType struct</returns>
    ''' <remarks></remarks>
    Private Function GetElementType(ByVal value As Short) As ValdezoElementType
        ' Same table keyed by numeric id; any id other than 60 or 501 gives the Typ 0 result.
        Select Case value
            Case 60
                Return New ValdezoElementType With {
                    .Txt = "SHEL3 ",
                    .Typ = 60,
                    .Nek = 3,
                    .Val = 3
                }
            Case 501
                Return New ValdezoElementType With {
                    .Txt = "LINE2 ",
                    .Typ = 501,
                    .Nek = 3,
                    .Val = 2
                }
            Case Else
                Return New ValdezoElementType With {
                    .Txt = "",
                    .Typ = 0,
                    .Nek = 0,
                    .Val = 0
                }
        End Select
    End Function

    ''' <summary>
    ''' Returns a material law id for a given string 
    ''' </summary>
    ''' <param name="value">Material string</param>
    ''' <returns>Material law id</returns>
    ''' <remarks>Currently only isotropic materials are supported.</remarks>
    Private Function GetMaterialLaw(ByVal value As String) As UShort
        ' Matching ignores case and surrounding spaces; only ANISOTROP yields 1, and any other
        ' text yields 0.
        Select Case UCase(Trim(value))
            Case "ANISOTROP"
                Return 1
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Returns a color for a given Markup color string
    ''' </summary>
    ''' <param name="value">Color string</param>
    ''' <returns>Color structure</returns>
    ''' <remarks>Only standard colors are supported (see System.Drawing.Color</remarks>
    Private Function GetMarkupColor(ByVal value As String) As Color
        ' Matching is case-sensitive on lowercase names, so any other text, such as "Red", falls
        ' back to black.
        Select Case value
            Case "black"
                Return Color.Black
            Case "blue"
                Return Color.Blue
            Case "green"
                Return Color.Green
            Case "cyan"
                Return Color.Cyan
            Case "red"
                Return Color.Red
            Case "magenta"
                Return Color.Magenta
            Case "yellow"
                Return Color.Yellow
            Case "white"
                Return Color.White
            Case Else
                Return Color.Black
        End Select
    End Function
End Class
