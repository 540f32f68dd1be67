''' <summary>
''' Loads a 3DS model picked by the user and shows a per-sub-object summary and vertex/triangle
''' lists. It then flattens every sub-object into shared mesh arrays and saves them through
''' sichern_.sichern. Control runs from the Load handler into einladen3ds, which reads the bytes
''' into Import3DSObject and calls Show3DSFileinfo, which also sets Total_Row. It then rebuilds the
''' render state, converts with umwandeln_sichern and closes the form. Show3DSFileinfo must run
''' before umwandeln_sichern, because the conversion loops over Total_Row. The render helpers share
''' rotation angles, scale and offsets held in fields, and write projected points into
''' per-sub-object lists inside points2DMainArray.
''' </summary>
Public Class _3ds

#Region "Declaration"
    Private Import3DSObject As New Import3DS
    Private Html_Str As String
    ''' <summary>
    ''' i and j are loop counters shared by several methods; umwandeln_sichern declares its own
    ''' local i instead.
    ''' </summary>
    Dim i, j As Integer
    Private SubObjectObj As SubObject3D
    Private VertexObj As vertex
    Private TriangleObj As Triangle
    ''' <summary>
    ''' Sub-object count, set by Show3DSFileinfo and read by umwandeln_sichern, so the info step has
    ''' to run first.
    ''' </summary>
    Private Total_Row As Integer
    Private Total_Column As Integer
#End Region

#Region "Declaration for 3DS File Render"
    Private cosa, cosb, sina, sinb As Double
    ' angles for 3D transform
    Private xTheta, yTheta, zTheta As Double
    Private xRotAngle, yRotAngle, zRotAngle As Double
    Private xMax, yMax, zMax, xMin, yMin, zMin As Double

    ''' <summary>
    ''' Used both as a loop counter and as an index into ArrayLists, so it only ever holds whole
    ''' numbers.
    ''' </summary>
    Private currentSubObjectIndex As Double
    Private xOffset, yOffset As Double
    Private rho As Double
    Private oldX, oldY, oldZ As Double


    Private scaleFactor As Double

    Private totalVertices, totalTriangles As Integer

    Private PointFObj As PointF

    ''' <summary>
    ''' points2DMainArray holds one ArrayList of projected PointF values per sub-object, in the same
    ''' order as SubObjectArray.
    ''' </summary>
    Private points2DMainArray, points3DMainArray As ArrayList
    ''' <summary>
    ''' These point at the current sub-object's lists while renderProcess runs; points2DArray
    ''' aliases an entry of points2DMainArray, so filling it fills that entry.
    ''' </summary>
    Private points2DArray, points3DArray As ArrayList
    Private triangleArray As ArrayList

    Private PrevPoint, CurrPoint As PointF

    Private RenderFlag As Boolean
    Private mouseDragFlag As Boolean

    Private pen, penSelected, penDefault, penSelectedTriangle As Pen
#End Region
    Dim wert As Integer
    ''' <summary>
    ''' Empty means no output name was chosen yet; umwandeln_sichern then builds one from
    ''' meansstruktur.
    ''' </summary>
    Dim datei_name As String = ""

    ''' <summary>
    ''' The pens and lists are created before initRenderScene, which calls Clear on
    ''' points2DMainArray and would fail if it were still Nothing.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Your Initial Code for Render
        Me.penSelected = New Pen(Color.LightGoldenrodYellow, 1)
        Me.penSelected.DashStyle = Drawing2D.DashStyle.Dash

        Me.penDefault = New Pen(Color.LimeGreen, 1)
        Me.penSelectedTriangle = New Pen(Color.Crimson, 1)
        Me.penSelectedTriangle.DashStyle = Drawing2D.DashStyle.Dash
        points2DMainArray = New ArrayList
        points3DMainArray = New ArrayList

        MainTabView.SelectedIndex = 1 'Render View
        RenderFlag = False

        ' Importer and render state are set up before the file dialog is shown.
        Import3DSObject.Init()
        initRenderScene() ' Initialize render settings
        RenderFlag = True
        mouseDragFlag = False
        Me.PictureBox_Render.Refresh()
        einladen3ds()
        ' The form closes after einladen3ds returns, whether or not a file was loaded.
        Me.Close()
    End Sub


    ''' <summary>
    ''' Nothing happens unless the dialog returns OK; RenderFlag stays False from reading until the
    ''' scene is rebuilt, so renderProcess skips the model while its data is replaced.
    ''' </summary>
    Public Sub einladen3ds()
        If OpenFileDialog_3DS.ShowDialog = Windows.Forms.DialogResult.OK Then
            RenderFlag = False
            ' The label shows the last path segment minus its last four characters, so
            ' "C:\m\teil.3ds" becomes "teil"; this assumes a four-character extension such as
            ' ".3ds".
            Dim dat() = OpenFileDialog_3DS.FileName.Split("\"c)
            Label_File.Text = "File: " & dat(dat.Length - 1).Substring(0, dat(dat.Length - 1).Length - 4)
            Import3DSObject.ByteArray = My.Computer.FileSystem.ReadAllBytes(OpenFileDialog_3DS.FileName)
            Import3DSObject.ReadFile()
            Show3DSFileinfo()

            ' Run again after ReadFile so points2DMainArray gets one list per sub-object of the
            ' new model.
            initRenderScene() ' Initialize render settings
            RenderFlag = True
            Me.PictureBox_Render.Refresh()
            umwandeln_sichern()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds the HTML summary table and the sub-object combo box in one pass over SubObjectArray;
    ''' names are HTML-encoded so characters like "&lt;" show as text.
    ''' </summary>
    Public Sub Show3DSFileinfo()
        ComboBox_SubObjects.Items.Clear()
        Total_Row = Import3DSObject.SubObjectArray.Count 'Subobjects 
        Html_Str = "<html><br><br><TABLE border=1 frame=box rules=all align=center bordercolor=#999999>"

        Html_Str &= "<TR height=30>"
        Html_Str &= "<TD ALIGN=left ><font size=2 face=Verdana>Serial No.</font></TD>"
        Html_Str &= "<TD ALIGN=left ><font size=2 face=Verdana>Sub-Object Name</font></TD>"
        Html_Str &= "<TD ALIGN=left ><font size=2 face=Verdana>Total Vertices</font></TD>"
        Html_Str &= "<TD ALIGN=left ><font size=2 face=Verdana>Total Triangles</font></TD>"
        Html_Str &= "</TR>"

        ' Rows are numbered from 1; Str adds a leading space for non-negative values, so row 1
        ' reads " 1.".
        For i = 1 To Total_Row
            SubObjectObj = Import3DSObject.SubObjectArray(i - 1)
            Html_Str &= "<TR height=30>"
            Html_Str &= "<TD ALIGN=left ><font size=2 face=Verdana>" & Str(i) & ".</font></TD>"
            Html_Str &= "<TD ALIGN=left ><font size=2 face=Verdana>" & System.Net.WebUtility.HtmlEncode(SubObjectObj.SubObjectName) & "</font></TD>"
            Html_Str &= "<TD ALIGN=left ><font size=2 face=Verdana>" & Str(SubObjectObj.VertexArray.Count) & "</font></TD>"
            Html_Str &= "<TD ALIGN=left ><font size=2 face=Verdana>" & Str(SubObjectObj.TriangleArray.Count) & "</font></TD>"
            Html_Str &= "</TR>"
            ComboBox_SubObjects.Items.Add(SubObjectObj.SubObjectName)
        Next
        ' Selecting the first entry throws if the model has no sub-objects; FillListBox below
        ' relies on this selection.
        ComboBox_SubObjects.SelectedIndex = 0
        Html_Str &= "</TABLE>"
        Html_Str &= "</html>"
        FillListBox()
        WebBrowser_FileInfo.DocumentText = Html_Str
    End Sub

    ''' <summary>
    ''' Lists the vertices and triangles of the sub-object currently selected in the combo box.
    ''' </summary>
    Public Sub FillListBox()
        ListBox_Triangle.Items.Clear()
        ListBox_Vertex.Items.Clear()

        SubObjectObj = Import3DSObject.SubObjectArray(ComboBox_SubObjects.SelectedIndex)

        Label_TotalVertices.Text = "Total Vertices: " & SubObjectObj.VertexArray.Count

        Label_TotalTriangles.Text = "Total Triangles: " & SubObjectObj.TriangleArray.Count

        For j = 0 To SubObjectObj.VertexArray.Count - 1
            VertexObj = SubObjectObj.VertexArray(j)
            ' Vertices are labelled from V0 and shown with two decimals and digit grouping, e.g.
            ' 1234.5 appears as "1,234.50" under an English culture.
            ListBox_Vertex.Items.Add("V" & j & ": (" & Format(VertexObj.X, "##,##0.00") & ", " & Format(VertexObj.Y, "##,##0.00") & ", " & Format(VertexObj.Z, "##,##0.00") & ")")
        Next
        If ListBox_Vertex.Items.Count > 0 Then ListBox_Vertex.SelectedIndex = 0

        For j = 0 To SubObjectObj.TriangleArray.Count - 1
            TriangleObj = SubObjectObj.TriangleArray(j)
            ' Triangles are labelled from T1, while their corner indices are shown exactly as
            ' stored in the triangle.
            ListBox_Triangle.Items.Add("T" & j + 1 & ": (" & TriangleObj.V1 & ", " & TriangleObj.V2 & ", " & TriangleObj.V3 & ")")
        Next
        If ListBox_Triangle.Items.Count > 0 Then ListBox_Triangle.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Flattens all sub-objects into global 1-based arrays: din8 holds node coordinates, in7 and
    ''' kfl hold triangle corner node numbers, le holds the group of each triangle and in5 holds one
    ''' row per sub-object. It then saves and recomputes the zoom.
    ''' </summary>
    Public Sub umwandeln_sichern()
        Dim je, jv As Integer
        Dim dum(1) As Integer
        nel = 0
        neck = 0
        Dim d, e, f, v As Integer
        Dim voli As Integer = 0
        Dim i As Integer
        ReDim dum(Total_Row + 1)
        dum(1) = 0

        ' The first pass only counts vertices so din8 can be sized; the dum values written here
        ' are overwritten by the second pass.
        For je = 1 To Total_Row
            SubObjectObj = Import3DSObject.SubObjectArray(je - 1)
            dum(je + 1) = SubObjectObj.VertexArray.Count

            For jv = 0 To SubObjectObj.VertexArray.Count - 1
                VertexObj = SubObjectObj.VertexArray(jv)
                neck += 1
            Next
            dum(je) = neck - voli
            voli = 0
        Next

        ReDim din8(neck, 3)
        neck = 0
        voli = 0
        dum(1) = 0

        ' The second pass copies coordinates into din8 rows 1..neck and sets dum(je) to the number
        ' of vertices in all earlier sub-objects, e.g. with sub-objects of 4 and 6 vertices,
        ' dum(1)=0 and dum(2)=4.
        For je = 1 To Total_Row
            SubObjectObj = Import3DSObject.SubObjectArray(je - 1)
            dum(je + 1) = SubObjectObj.VertexArray.Count

            For jv = 0 To SubObjectObj.VertexArray.Count - 1
                VertexObj = SubObjectObj.VertexArray(jv)
                neck += 1
                voli += 1
                din8(neck, 1) = VertexObj.X
                din8(neck, 2) = VertexObj.Y
                din8(neck, 3) = VertexObj.Z
            Next
            ' voli counts only this sub-object's vertices, so neck - voli is the row offset where
            ' it started.
            dum(je) = neck - voli
            voli = 0
        Next
        v = 0
        ' Counts triangles over all sub-objects to size in7 and le.
        For je = 1 To Total_Row
            v = dum(je)
            SubObjectObj = Import3DSObject.SubObjectArray(je - 1)
            For jv = 0 To SubObjectObj.TriangleArray.Count - 1
                nel += 1
            Next
        Next
        ReDim in7(nel, 10)
        ReDim le(nel)
        nel = 0
        For je = 1 To Total_Row
            v = dum(je)
            SubObjectObj = Import3DSObject.SubObjectArray(je - 1)
            For jv = 0 To SubObjectObj.TriangleArray.Count - 1
                TriangleObj = SubObjectObj.TriangleArray(jv)
                d = TriangleObj.V1
                e = TriangleObj.V2
                f = TriangleObj.V3
                nel += 1
                ' le records which sub-object, counted from 1, each triangle came from.
                le(nel) = je
                ' Local 0-based corner indices become global 1-based node numbers: with offset 4,
                ' corners (0,1,2) of the second sub-object map to nodes 5, 6, 7 in din8.
                in7(nel, 1) = d + 1 + v
                in7(nel, 2) = e + 1 + v
                in7(nel, 3) = f + 1 + v
            Next
        Next
        ' One group per sub-object, each given the same colour values in columns 6 to 9.
        ngrup = Total_Row
        ReDim in5(ngrup, 10)
        For i = 1 To ngrup
            in5(i, 6) = RGB(255, 255, 0)
            in5(i, 7) = 255
            in5(i, 8) = 255
            in5(i, 9) = 0
        Next i

        nfla = nel

        ' One face per element; kfl is sized here like in7 and le (columns up to 11, as the other
        ' loaders size it).
        ReDim kfl(nel, 11)
        ' Each face copies its triangle's three node numbers, records its own number in column 10
        ' and clears column 4.
        For i = 1 To nel
            For jv = 1 To 3
                kfl(i, jv) = in7(i, jv)
            Next jv
            kfl(i, 10) = i
            kfl(i, 4) = 0
        Next i

        ' With no name chosen, the output file is netz.fem appended to meansstruktur.
        If datei_name = "" Then datei_name = meansstruktur & "netz.fem"
        meansdatei = datei_name
        wert_2 = 1 '  2. aufruf

        ' Saving and the zoom calculation run only after all mesh arrays above have been filled.
        Call sichern_.sichern()
        Call zoom_means_berechnen()


    End Sub

    ''' <summary>
    ''' For P1=(0,0), P2=(1,0), P3=(0,1) the expression gives 1, the cross product of P1-P3 and
    ''' P2-P3; swapping P1 and P2 gives -1.
    ''' </summary>
    Public Function GetArea(ByVal P1 As PointF, ByVal P2 As PointF, ByVal P3 As PointF) As Double
        ' It finds the area of the triangle formed by the given three vertices
        ' if the coordinates are in counter clockwise order.  Otherwise, this will give you -1 * the area
        Return (((P1.X - P3.X) * (P2.Y - P3.Y)) - ((P1.Y - P3.Y) * (P2.X - P3.X)))
    End Function

    Private Sub PictureBox_Render_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox_Render.Paint

    End Sub

    Private Sub renderProcess(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Render.Tick

    End Sub

    ''' <summary>
    ''' Projects every sub-object while RenderFlag is set; points2DMainArray must hold one list per
    ''' sub-object, as initRenderScene builds it, or the Item lookup fails.
    ''' </summary>
    Private Sub renderProcess()
        If RenderFlag = True Then
            ' Refreshes cosa, cosb, sina and sinb from the current view angles before each pass.
            ini(xTheta, yTheta)
            For currentSubObjectIndex = 0 To Import3DSObject.SubObjectArray.Count - 1
                SubObjectObj = Import3DSObject.SubObjectArray(currentSubObjectIndex)
                totalVertices = SubObjectObj.VertexArray.Count
                totalTriangles = SubObjectObj.TriangleArray.Count

                ' points2DArray refers into points2DMainArray, so applyProjection's Clear and Add
                ' refill this sub-object's list in place.
                points2DArray = points2DMainArray.Item(currentSubObjectIndex)
                points3DArray = SubObjectObj.VertexArray
                triangleArray = SubObjectObj.TriangleArray

                applyProjection()
            Next
        End If


    End Sub

    Private Sub CheckBox_Selection_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Selection.CheckedChanged

    End Sub

    Private Sub CheckBox_Cull_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Cull.CheckedChanged

    End Sub

    Private Sub CheckBox_PointView_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_PointView.CheckedChanged

    End Sub

    Private Sub CheckBox_AntiAlias_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_AntiAlias.CheckedChanged

    End Sub

    Private Sub ListBox_Triangle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox_Triangle.SelectedIndexChanged

    End Sub

    Private Sub ListBox_Vertex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox_Vertex.SelectedIndexChanged

    End Sub

    Private Sub NumericUpDown_Scale_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_Scale.ValueChanged

    End Sub

    Private Sub ComboBox_SubObjects_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_SubObjects.SelectedIndexChanged

    End Sub

    Private Sub PictureBox_Render_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Render.MouseDown

    End Sub

    Private Sub PictureBox_Render_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Render.MouseMove

    End Sub

    Private Sub PictureBox_Render_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Render.MouseUp

    End Sub

    'Render Functions ..........................................................
    Public Sub ini(ByVal cos1 As Double, ByVal cos2 As Double)
        ' Arguments are taken in degrees: ini(90, 0) gives sina = 1, cosa ≈ 0, cosb = 1 and sinb =
        ' 0.
        cosa = Math.Cos(cos1 * Math.PI / 180.0)
        cosb = Math.Cos(cos2 * Math.PI / 180.0)
        sina = Math.Sin(cos1 * Math.PI / 180.0)
        sinb = Math.Sin(cos2 * Math.PI / 180.0)
    End Sub

    ' .........................................................................................
    Public Sub initRenderScene()
        ' Sets a fixed camera distance, projection centre, angles in radians and scale; the centre
        ' sits 100 pixels below the middle of the picture box.
        rho = 2
        xOffset = PictureBox_Render.Size.Width / 2
        yOffset = PictureBox_Render.Size.Height / 2 + 100
        xRotAngle = 0.3
        yRotAngle = 0.3
        xTheta = 0.3F
        yTheta = 1.3F
        scaleFactor = NumericUpDown_Scale.Value
        currentSubObjectIndex = 0 'intially first sub object will be considered as current sub object
        'the points2DMainArray will container sub arrays, equal to the number of sub objects
        'each sub array will haver projected coordinates for all the vertices for that specific subobject

        points2DMainArray.Clear()

        ' Rebuilds points2DMainArray with one empty list per sub-object, so this must run again
        ' after each new file is read.
        For currentSubObjectIndex = 0 To Import3DSObject.SubObjectArray.Count - 1
            points2DMainArray.Add(New ArrayList)
        Next currentSubObjectIndex
    End Sub

    ''' <summary>
    ''' The bounding box starts at 0 on every axis, so it always contains the origin: X values all
    ''' between 2 and 5 give xMin = 0 and xMax = 5. Each vertex is also appended to din8 after row
    ''' neck, so din8 must already have room.
    ''' </summary>
    Public Sub getLimits()
        ' Shows a message box on every call.
        MsgBox("limit")
        xMax = 0
        xMin = 0
        yMax = 0
        yMin = 0
        zMax = 0
        zMin = 0
        For i = 0 To totalVertices - 1
            VertexObj = points3DArray.Item(i)
            xMax = getMax(VertexObj.X, xMax)
            yMax = getMax(VertexObj.Y, yMax)
            zMax = getMax(VertexObj.Z, zMax)
            xMin = getMin(VertexObj.X, xMin)
            yMin = getMin(VertexObj.Y, yMin)
            zMin = getMin(VertexObj.Z, zMin)
            neck += 1
            din8(neck, 1) = VertexObj.X
            din8(neck, 2) = VertexObj.Y
            din8(neck, 3) = VertexObj.Z
        Next
    End Sub

    ''' <summary>
    ''' Rotates the current sub-object's vertices about the Y axis by yRotAngle radians, in place,
    ''' so each call adds another 0.3 rad after initRenderScene; totalVertices must match
    ''' points3DArray.
    ''' </summary>
    Public Sub makeYRotation()
        For i = 0 To totalVertices - 1
            VertexObj = points3DArray.Item(i)
            oldX = VertexObj.X
            oldZ = VertexObj.Z
            VertexObj.X = oldX * Math.Cos(yRotAngle) - oldZ * Math.Sin(yRotAngle)
            VertexObj.Z = oldX * Math.Sin(yRotAngle) + oldZ * Math.Cos(yRotAngle)
            ' Removing and reinserting at i keeps the list order and stores VertexObj back into
            ' slot i.
            points3DArray.RemoveAt(i)
            points3DArray.Insert(i, VertexObj)
        Next
    End Sub

    ''' <summary>
    ''' Mirrors makeYRotation about the X axis, mixing Y and Z by xRotAngle.
    ''' </summary>
    Public Sub makeXRotation()
        For i = 0 To totalVertices - 1
            VertexObj = points3DArray.Item(i)
            oldY = VertexObj.Y
            oldZ = VertexObj.Z
            VertexObj.Y = oldY * Math.Cos(xRotAngle) - oldZ * Math.Sin(xRotAngle)
            VertexObj.Z = oldY * Math.Sin(xRotAngle) + oldZ * Math.Cos(xRotAngle)
            points3DArray.RemoveAt(i)
            points3DArray.Insert(i, VertexObj)
        Next
    End Sub

    ''' <summary>
    ''' Maps each 3D vertex through a view rotation built from xTheta and yTheta in radians, then
    ''' scales, flips and shifts it into picture-box pixels; z1 is the depth along the view and does
    ''' not enter the 2D point.
    ''' </summary>
    Public Sub applyProjection()

        Dim A1, B1, C1, A3, B3, C3, A4, B4, C4, A5, B5, C5 As Double
        Dim cs1, sn1, cs2, sn2, cs3, sn3 As Double
        Dim x1, y1, z1, x2, y2, z2 As Double

        cs1 = Math.Cos(xTheta) : sn1 = Math.Sin(xTheta)
        cs2 = Math.Cos(yTheta) : sn2 = Math.Sin(yTheta)
        A1 = -sn1 : B1 = -cs2 * cs1 : C1 = sn2 * cs1
        A3 = cs1 : B3 = -cs2 * sn1 : C3 = sn2 * sn1
        A4 = sn2 : B4 = cs2
        C5 = -rho

        points2DArray.Clear()

        For i = 0 To points3DArray.Count - 1
            VertexObj = points3DArray.Item(i)

            x1 = A1 * VertexObj.X + A3 * VertexObj.Y
            y1 = B1 * VertexObj.X + B3 * VertexObj.Y + A4 * VertexObj.Z
            z1 = C1 * VertexObj.X + C3 * VertexObj.Y + B4 * VertexObj.Z + C5

            ' With the initial angles 0.3 and 1.3, vertex (1,0,0) gives x1 ≈ -0.296 and y1 ≈
            ' -0.256, so it lands about 0.296·scaleFactor right of xOffset and 0.256·scaleFactor
            ' below yOffset.
            x2 = -x1 * scaleFactor + xOffset
            y2 = -y1 * scaleFactor + yOffset

            ' PointF is a structure, so each Add stores a copy and reusing PointFObj leaves
            ' earlier points unchanged.
            PointFObj.X = x2
            PointFObj.Y = y2
            points2DArray.Add(PointFObj)
        Next
    End Sub

    ''' <summary>
    ''' Returns no1 on ties; getMin below mirrors this.
    ''' </summary>
    Public Function getMax(ByVal no1 As Double, ByVal no2 As Double) As Double
        If no1 >= no2 Then
            Return no1
        End If
        Return no2
    End Function

    Public Function getMin(ByVal no1 As Double, ByVal no2 As Double) As Double
        If no1 <= no2 Then
            Return no1
        End If
        Return no2
    End Function

    Private Sub MainForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stops the timer so no Tick fires after the form has closed.
        Timer_Render.Stop()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Saves again using whatever mesh arrays are currently loaded.
        Call sichern_.sichern()
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BeendenToolStripMenuItem.Click

    End Sub

    Private Sub WebBrowser_FileInfo_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser_FileInfo.DocumentCompleted

    End Sub


End Class
