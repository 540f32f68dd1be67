' Builds and draws a sphere centred on the origin as an indexed triangle list of positions only.
' The constructor fills vertex and index buffers from radius and segments, using segments for both
' rows and columns. Apply binds topology, vertex buffer and 16-bit index buffer to the current
' context. Draw then issues one indexed draw. _ApplyFailed makes Draw do nothing after a failed
' Apply and limits each failure to one log line until Apply(context) succeeds.
Imports SlimDX
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI
Imports System.Runtime.InteropServices

''' <summary>
''' Represents a skybox object.
''' </summary>
Public Class EnvironmentSphere
    Inherits IsDisposable
#Region "Private Variables"
    Private _D3D11Device As SlimDX.Direct3D11.Device
    Private _D3D11Context As SlimDX.Direct3D11.DeviceContext
    Private _LastError As EngineResultType.EngineResult

    Private _VertexBuffer As SlimDX.Direct3D11.Buffer
    Private _IndexBuffer As SlimDX.Direct3D11.Buffer
    ''' <summary>
    ''' Set by CreateIndexBuffer to (rows - 1) * columns * 6. With segments = 8 that is 7 * 8 * 6 =
    ''' 336.
    ''' </summary>
    Private _IndexLength As Integer
    ''' <summary>
    ''' Cleared only in Apply(context) with a non-Nothing context; the parameterless Apply sets it
    ''' but never clears it.
    ''' </summary>
    Private _ApplyFailed As Boolean = False
#End Region

#Region "Properties"

    Public ReadOnly Property Layout() As VertexLayoutType.VertexLayout
        Get
            Return VertexLayoutType.VertexLayout.PositionOnly
        End Get
    End Property

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Indices are 16-bit, so every vertex index must fit in UInt16. For segments = 255 the vertex
    ''' count is 254 * 256 + 2 = 65026, which fits. For 256 it is 255 * 257 + 2 = 65537, and the
    ''' last index, 65536, does not.
    ''' </summary>
    Sub New(dX11Device As DX11Device, segments As Integer, radius As Single)
        _LastError = EngineResultType.EngineResult.OK
        If dX11Device Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidDevice
            Console.WriteLine("EnvSphere.New: Invalid device.")
        Else
            _D3D11Device = dX11Device.D3D11Device
            _D3D11Context = _D3D11Device.ImmediateContext

            If Not CreateVertexBuffer(radius, segments, segments) Then Exit Sub
            If Not CreateIndexBuffer(segments, segments) Then Exit Sub
        End If
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Apply the pipeline state.
    ''' </summary>
    ''' <param name="context">The <c>DeviceContext</c> being used.</param>
    ''' <remarks>This overload is used in thread code.</remarks>
    Public Sub Apply(context As SlimDX.Direct3D11.DeviceContext)
        If context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            If Not _ApplyFailed Then
                Console.WriteLine("EnvSphere.Apply: Invalid context.")
                _ApplyFailed = True
            End If
        Else
            ' Resetting here lets a recovered context re-enable Draw and re-arm the one-time log
            ' messages.
            _LastError = EngineResultType.EngineResult.OK
            _ApplyFailed = False
            _D3D11Context = context
            Apply()
        End If
    End Sub

    ''' <summary>
    ''' Apply the pipeline state.
    ''' </summary>
    ''' <remarks>This overload is used in non-thread code.</remarks>
    Public Sub Apply()
        If _VertexBuffer Is Nothing Or _IndexBuffer Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidVertexOrIndexBuffer
            If Not _ApplyFailed Then
                Console.WriteLine("EnvSphere.Apply: Invalid vertex or index buffer.")
                _ApplyFailed = True
            End If
            Exit Sub
        End If

        With _D3D11Context
            .InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleList
            .InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(_VertexBuffer, CustomVertex.StrideSize(VertexLayoutType.VertexLayout.PositionOnly), 0))
            ' R16_UInt matches the UInt16 values written in CreateIndexBuffer.
            .InputAssembler.SetIndexBuffer(_IndexBuffer, Format.R16_UInt, 0)
        End With
    End Sub

    Public Sub Draw()
        ' Skips on a failed Apply, but checks no buffers itself, so Apply must run first.
        If _ApplyFailed Then Exit Sub
        _D3D11Context.DrawIndexed(_IndexLength, 0, 0)
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Creates vertices for the sphere. 
    ''' </summary>
    ''' <param name="radius">The radius of the sphere.</param>
    ''' <param name="columns">The number of columns to segment the sphere into.</param>
    ''' <param name="rows">The number of rows to segment the sphere into.</param>
    Private Function CreateVertexBuffer(radius As Single, columns As Integer, rows As Integer) As Boolean
        ' One vertex per pole plus rows - 1 rings of columns + 1 vertices each. With segments = 8
        ' this gives 7 * 9 + 2 = 65.
        Dim count As Integer = (rows - 1) * (columns + 1) + 2
        ' Byte size uses Marshal.SizeOf, while Apply uses CustomVertex.StrideSize; the two must
        ' agree.
        Dim FVFSize As Long = count * Marshal.SizeOf(Of CustomVertex.PositionOnly)
        Dim vbd As New BufferDescription()
        vbd.SizeInBytes = FVFSize
        vbd.Usage = ResourceUsage.Default
        vbd.BindFlags = BindFlags.VertexBuffer
        vbd.CpuAccessFlags = CpuAccessFlags.None
        vbd.OptionFlags = ResourceOptionFlags.None

        Dim vs As DataStream = Nothing
        Try
            vs = New DataStream(FVFSize, True, True)
            vs.Position = 0

            Dim row As Integer, column As Integer

            Dim theta As Single = 0.0F
            ' Theta is measured from the +Y pole, since Y = radius * cos(theta). With rows = 8 the
            ' rings lie at 22.5 to 157.5 degrees.
            Dim dtheta As Single = CSng(Math.PI / (rows))
            Dim sinp, cosp As Double
            Dim phi As Single = 0.0F
            ' Each ring writes columns + 1 vertices, so the last one at phi = 2*pi repeats column
            ' 0's position. This closes the seam without wrapping indices.
            Dim dphi As Single = CSng(2.0F * Math.PI / columns)
            Dim sint, cost As Double

            Dim X As New CustomVertex.PositionOnly

            ' First Pole
            X.Position.X = 0.0F
            X.Position.Y = radius
            X.Position.Z = 0.0F
            vs.Write(X)

            ' Ring r starts at vertex index 1 + (r - 1) * (columns + 1); the top pole is index 0.
            For row = 1 To rows - 1
                theta = row * dtheta
                cosp = Math.Cos(theta)
                sinp = Math.Sin(theta)
                For column = 0 To columns
                    phi = column * dphi
                    cost = Math.Cos(phi)
                    sint = Math.Sin(phi)
                    X.Position.X = CSng(radius * sinp * cost)
                    X.Position.Y = CSng(radius * cosp)
                    X.Position.Z = CSng(radius * sinp * sint)
                    vs.Write(X)
                Next
            Next

            ' Second Pole
            X.Position.X = 0.0F
            ' The bottom pole is the last vertex, index count - 1.
            X.Position.Y = -radius
            X.Position.Z = 0.0F
            vs.Write(X)

            vs.Position = 0

            _VertexBuffer = New Buffer(_D3D11Device, vs, vbd)

            vs.Close()

            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.VertexBufferCreationFailed
            Console.WriteLine("EnvSphere.CreateVertexBuffer: Error: " & ex.ToString)
            Return False
        Finally
            If vs IsNot Nothing Then vs.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Creates indices for the sphere.
    ''' </summary>
    ''' <param name="columns">The number of columns to segment the sphere into.</param>
    ''' <param name="rows">The number of rows to segment the sphere into.</param>
    Private Function CreateIndexBuffer(columns As Integer, rows As Integer) As Boolean
        ' Top and bottom caps give 3 * columns indices each, and the rows - 2 bands give 6 *
        ' columns each, for 6 * columns * (rows - 1) in total.
        _IndexLength = (rows - 1) * columns * 6
        Dim FVFSize As Long = _IndexLength * Marshal.SizeOf(Of UInt16)
        Dim vbd As New BufferDescription()
        vbd.SizeInBytes = FVFSize
        vbd.Usage = ResourceUsage.Default
        vbd.BindFlags = BindFlags.IndexBuffer
        vbd.CpuAccessFlags = CpuAccessFlags.None
        vbd.OptionFlags = ResourceOptionFlags.None

        Dim vs As DataStream = Nothing
        Try
            vs = New DataStream(FVFSize, True, True)
            vs.Position = 0

            Dim row, column, offset, topoffset As Integer
            ' Top cap
            For column = 0 To columns - 1
                ' A fan around pole 0, joining consecutive vertices of the first ring.
                offset = column + 1
                vs.Write(Of UInt16)(0)
                vs.Write(Of UInt16)(offset)
                vs.Write(Of UInt16)(offset + 1)
            Next

            ' Ring width in vertices, including the repeated seam vertex.
            topoffset = columns + 1
            ' Rows - 2 bands join the rows - 1 rings. With rows = 2 this loop does not run.
            For row = 0 To rows - 3
                offset = row * topoffset + 1

                For column = 0 To columns - 1
                    ' Two triangles per quad between this ring and the next. With columns = 8,
                    ' band 0 starts at offset 1 and its first quad is 1, 10, 2 and 11, 2, 10.
                    vs.Write(Of UInt16)(offset + column)
                    vs.Write(Of UInt16)(offset + topoffset + column)
                    vs.Write(Of UInt16)(offset + column + 1)

                    vs.Write(Of UInt16)(offset + topoffset + column + 1)
                    vs.Write(Of UInt16)(offset + column + 1)
                    vs.Write(Of UInt16)(offset + topoffset + column)
                Next
            Next

            ' Bottom cap
            offset = (rows - 2) * topoffset + 1
            ' Offset is the start of the last ring, and offset + topoffset is the bottom pole.
            ' With segments = 8: offset = 6 * 9 + 1 = 55, and 55 + 9 = 64, the last of 65
            ' vertices.
            For column = 0 To columns - 1
                vs.Write(Of UInt16)(offset + column)
                vs.Write(Of UInt16)(offset + topoffset)
                vs.Write(Of UInt16)(offset + column + 1)
            Next
            vs.Position = 0

            _IndexBuffer = New Buffer(_D3D11Device, vs, vbd)

            vs.Close()

            Return True
        Catch ex As Exception
            _LastError = EngineResultType.EngineResult.IndexBufferCreationFailed
            Console.WriteLine("EnvSphere.CreateIndexBuffer: Error: " & ex.ToString)
            Return False
        Finally
            If vs IsNot Nothing Then vs.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Releases unmanaged resources used by this object.
    ''' </summary>
    ''' <param name="disposing">Flag indicating if both managed and unmanaged or just unmanaged resources are to be deallocated.</param>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The disposed flag comes from the base class and prevents a second release of the
        ' buffers.
        If Not disposed Then
            If disposing Then
                If _VertexBuffer IsNot Nothing Then _VertexBuffer.Dispose()
                If _IndexBuffer IsNot Nothing Then _IndexBuffer.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub
#End Region
End Class
