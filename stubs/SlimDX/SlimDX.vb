' Stand-in for SlimDX (DirectX for .NET), namespace SlimDX: the maths the engine and the viewer
' rely on (Vector2/3/4, Matrix, Quaternion, Color4, Ray) with SlimDX's conventions (row vectors,
' a point times World times View times Projection, left- and right-handed camera matrices), the
' byte packing of DataStream/DataBox, and the COM object base every device object derives from.
' Written from the callers in 001_DX11Engine and 003_StepViewer; only the members they call.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace SlimDX

    ''' <summary>Stand-in: what every device object is; Dispose releases nothing.</summary>
    Public Interface IComObject
        Inherits IDisposable
    End Interface

    Public MustInherit Class ComObject
        Implements IComObject
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Stand-in: the HRESULT a call returns; the stand-in's calls all succeed (code 0).</summary>
    Public Structure Result
        Public Code As Integer
        Public Shared Operator =(a As Result, b As Result) As Boolean
            Return a.Code = b.Code
        End Operator
        Public Shared Operator <>(a As Result, b As Result) As Boolean
            Return a.Code <> b.Code
        End Operator
    End Structure

    Public NotInheritable Class ResultCode
        Public Shared ReadOnly Property Success As Result
            Get
                Return New Result
            End Get
        End Property
    End Class

    Public Structure Rational
        Public Numerator As Integer
        Public Denominator As Integer
        Public Sub New(numerator As Integer, denominator As Integer)
            Me.Numerator = numerator
            Me.Denominator = denominator
        End Sub
    End Structure

    ''' <summary>Stand-in: a fixed-size block of bytes; Write/Read pack structures as laid out in memory.</summary>
    Public Class DataStream
        Inherits Stream
        Private ReadOnly _Data As Byte()
        Private _Position As Long

        ''' <summary>
        ''' Both flags are ignored in this stub, and CanRead and CanWrite always return True.
        ''' SlimDX's DataStream keeps the two flags and reports them through CanRead and CanWrite.
        ''' It also allocates unmanaged memory for the block, while here it is a managed array whose
        ''' size must fit in an Integer.
        ''' </summary>
        Public Sub New(sizeInBytes As Long, canRead As Boolean, canWrite As Boolean)
            _Data = New Byte(CInt(sizeInBytes) - 1) {}
        End Sub

        ''' <summary>Wraps a copy of the array's bytes.</summary>
        Public Sub New(userBuffer As Array, canRead As Boolean, canWrite As Boolean)
            ' SlimDX pins the user array and uses it as the stream's own storage, so writes
            ' through the stream land in the array. Here the bytes are copied once, so later
            ' writes change only Data, and later changes to the array are never seen by the
            ' stream.
            Dim h = GCHandle.Alloc(userBuffer, GCHandleType.Pinned)
            Try
                Dim size = userBuffer.Length * Marshal.SizeOf(userBuffer.GetType().GetElementType())
                _Data = New Byte(size - 1) {}
                Marshal.Copy(h.AddrOfPinnedObject(), _Data, 0, size)
            Finally
                h.Free()
            End Try
        End Sub

        ''' <summary>The bytes of the stream (for readers of the stand-in, e.g. Buffer).</summary>
        Public ReadOnly Property Data As Byte()
            Get
                Return _Data
            End Get
        End Property

        Public Overloads Sub Write(Of T As Structure)(value As T)
            Dim size = Marshal.SizeOf(GetType(T))
            Dim h = GCHandle.Alloc(_Data, GCHandleType.Pinned)
            Try
                If _Position + size > _Data.Length Then Throw New EndOfStreamException("DataStream: write past the end.")
                Marshal.StructureToPtr(value, h.AddrOfPinnedObject() + CInt(_Position), False)
            Finally
                h.Free()
            End Try
            _Position += size
        End Sub

        Public Overloads Function Read(Of T As Structure)() As T
            Dim size = Marshal.SizeOf(GetType(T))
            If _Position + size > _Data.Length Then Throw New EndOfStreamException("DataStream: read past the end.")
            Dim h = GCHandle.Alloc(_Data, GCHandleType.Pinned)
            Try
                Read = CType(Marshal.PtrToStructure(h.AddrOfPinnedObject() + CInt(_Position), GetType(T)), T)
            Finally
                h.Free()
            End Try
            _Position += size
        End Function

        Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
            Dim n = CInt(Math.Max(0, Math.Min(count, _Data.Length - _Position)))
            System.Buffer.BlockCopy(_Data, CInt(_Position), buffer, offset, n)
            _Position += n
            Return n
        End Function

        Public Overrides Sub Write(buffer() As Byte, offset As Integer, count As Integer)
            If _Position + count > _Data.Length Then Throw New EndOfStreamException("DataStream: write past the end.")
            System.Buffer.BlockCopy(buffer, offset, _Data, CInt(_Position), count)
            _Position += count
        End Sub

        Public Overrides Property Position As Long
            Get
                Return _Position
            End Get
            Set(value As Long)
                _Position = value
            End Set
        End Property

        Public Overrides ReadOnly Property Length As Long
            Get
                Return _Data.Length
            End Get
        End Property

        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides Sub Flush()
        End Sub
        Public Overrides Function Seek(offset As Long, origin As SeekOrigin) As Long
            Select Case origin
                Case SeekOrigin.Begin : _Position = offset
                Case SeekOrigin.Current : _Position += offset
                Case Else : _Position = _Data.Length + offset
            End Select
            Return _Position
        End Function
        Public Overrides Sub SetLength(value As Long)
            Throw New NotSupportedException()
        End Sub
    End Class

    Public Class DataBox
        Public ReadOnly Property Data As DataStream
        ''' <summary>
        ''' This stub drops rowPitch and slicePitch. SlimDX's DataBox keeps them as its RowPitch and
        ''' SlicePitch properties, which this class does not have.
        ''' </summary>
        Public Sub New(rowPitch As Integer, slicePitch As Integer, data As DataStream)
            _Data = data
        End Sub
    End Class

    <StructLayout(LayoutKind.Sequential, Pack:=4)>
    Public Structure Vector2
        Public X As Single
        Public Y As Single
        Public Sub New(x As Single, y As Single)
            Me.X = x
            Me.Y = y
        End Sub
        Public Function Length() As Single
            Return CSng(Math.Sqrt(X * X + Y * Y))
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=4)>
    Public Structure Vector3
        Public X As Single
        Public Y As Single
        Public Z As Single

        Public Sub New(x As Single, y As Single, z As Single)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Shared ReadOnly Property Zero As Vector3
            Get
                Return New Vector3(0, 0, 0)
            End Get
        End Property
        Public Shared ReadOnly Property UnitX As Vector3
            Get
                Return New Vector3(1, 0, 0)
            End Get
        End Property
        Public Shared ReadOnly Property UnitY As Vector3
            Get
                Return New Vector3(0, 1, 0)
            End Get
        End Property
        Public Shared ReadOnly Property UnitZ As Vector3
            Get
                Return New Vector3(0, 0, 1)
            End Get
        End Property

        Public Function Length() As Single
            Return CSng(Math.Sqrt(X * X + Y * Y + Z * Z))
        End Function

        Public Sub Normalize()
            Dim n = Normalize(Me)
            X = n.X : Y = n.Y : Z = n.Z
        End Sub

        Public Shared Function Normalize(v As Vector3) As Vector3
            Dim l = v.Length()
            If l = 0 Then Return v
            Return New Vector3(v.X / l, v.Y / l, v.Z / l)
        End Function

        Public Shared Function Add(a As Vector3, b As Vector3) As Vector3
            Return New Vector3(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Function
        Public Shared Function Subtract(a As Vector3, b As Vector3) As Vector3
            Return New Vector3(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Function
        Public Shared Function Negate(v As Vector3) As Vector3
            Return New Vector3(-v.X, -v.Y, -v.Z)
        End Function
        Public Shared Function Dot(a As Vector3, b As Vector3) As Single
            Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
        End Function
        Public Shared Function Cross(a As Vector3, b As Vector3) As Vector3
            Return New Vector3(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
        End Function

        ''' <summary>(X, Y, Z, 1) times the matrix, as a row vector; no divide by W.</summary>
        Public Shared Function Transform(v As Vector3, m As Matrix) As Vector4
            Return New Vector4(v.X * m.M11 + v.Y * m.M21 + v.Z * m.M31 + m.M41,
                               v.X * m.M12 + v.Y * m.M22 + v.Z * m.M32 + m.M42,
                               v.X * m.M13 + v.Y * m.M23 + v.Z * m.M33 + m.M43,
                               v.X * m.M14 + v.Y * m.M24 + v.Z * m.M34 + m.M44)
        End Function

        ''' <summary>(X, Y, Z, 1) times the matrix, divided by the resulting W.</summary>
        Public Shared Function TransformCoordinate(v As Vector3, m As Matrix) As Vector3
            Dim r = Transform(v, m)
            Return New Vector3(r.X / r.W, r.Y / r.W, r.Z / r.W)
        End Function

        ''' <summary>(X, Y, Z, 0) times the matrix: a direction, no translation.</summary>
        Public Shared Function TransformNormal(v As Vector3, m As Matrix) As Vector3
            Return New Vector3(v.X * m.M11 + v.Y * m.M21 + v.Z * m.M31,
                               v.X * m.M12 + v.Y * m.M22 + v.Z * m.M32,
                               v.X * m.M13 + v.Y * m.M23 + v.Z * m.M33)
        End Function

        ''' <summary>World to screen: clip space through the viewport (x, y, width, height, minZ, maxZ); screen Y grows downwards.</summary>
        Public Shared Function Project(v As Vector3, x As Single, y As Single, width As Single, height As Single, minZ As Single, maxZ As Single, worldViewProjection As Matrix) As Vector3
            Dim p = TransformCoordinate(v, worldViewProjection)
            Return New Vector3(x + (1.0F + p.X) * 0.5F * width,
                               y + (1.0F - p.Y) * 0.5F * height,
                               minZ + p.Z * (maxZ - minZ))
        End Function

        ''' <summary>Screen to world: the inverse of Project.</summary>
        Public Shared Function Unproject(v As Vector3, x As Single, y As Single, width As Single, height As Single, minZ As Single, maxZ As Single, worldViewProjection As Matrix) As Vector3
            Dim p As New Vector3((v.X - x) / width * 2.0F - 1.0F,
                                 -((v.Y - y) / height * 2.0F - 1.0F),
                                 (v.Z - minZ) / (maxZ - minZ))
            Return TransformCoordinate(p, Matrix.Invert(worldViewProjection))
        End Function

        Public Shared Operator +(a As Vector3, b As Vector3) As Vector3
            Return Add(a, b)
        End Operator
        Public Shared Operator -(a As Vector3, b As Vector3) As Vector3
            Return Subtract(a, b)
        End Operator
        Public Shared Operator -(v As Vector3) As Vector3
            Return Negate(v)
        End Operator
        Public Shared Operator *(v As Vector3, s As Single) As Vector3
            Return New Vector3(v.X * s, v.Y * s, v.Z * s)
        End Operator
        Public Shared Operator =(a As Vector3, b As Vector3) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(a As Vector3, b As Vector3) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.CurrentCulture, "X:{0} Y:{1} Z:{2}", X, Y, Z)
        End Function
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=4)>
    Public Structure Vector4
        Public X As Single
        Public Y As Single
        Public Z As Single
        Public W As Single
        Public Sub New(x As Single, y As Single, z As Single, w As Single)
            Me.X = x
            Me.Y = y
            Me.Z = z
            Me.W = w
        End Sub
    End Structure

    ''' <summary>Row-major 4x4 matrix for row vectors: a point times A times B applies A first.</summary>
    <StructLayout(LayoutKind.Sequential, Pack:=4)>
    Public Structure Matrix
        Public M11 As Single, M12 As Single, M13 As Single, M14 As Single
        Public M21 As Single, M22 As Single, M23 As Single, M24 As Single
        Public M31 As Single, M32 As Single, M33 As Single, M34 As Single
        Public M41 As Single, M42 As Single, M43 As Single, M44 As Single

        Private Property Item(r As Integer, c As Integer) As Single
            Get
                Select Case r * 4 + c
                    Case 0 : Return M11
                    Case 1 : Return M12
                    Case 2 : Return M13
                    Case 3 : Return M14
                    Case 4 : Return M21
                    Case 5 : Return M22
                    Case 6 : Return M23
                    Case 7 : Return M24
                    Case 8 : Return M31
                    Case 9 : Return M32
                    Case 10 : Return M33
                    Case 11 : Return M34
                    Case 12 : Return M41
                    Case 13 : Return M42
                    Case 14 : Return M43
                    Case Else : Return M44
                End Select
            End Get
            Set(value As Single)
                Select Case r * 4 + c
                    Case 0 : M11 = value
                    Case 1 : M12 = value
                    Case 2 : M13 = value
                    Case 3 : M14 = value
                    Case 4 : M21 = value
                    Case 5 : M22 = value
                    Case 6 : M23 = value
                    Case 7 : M24 = value
                    Case 8 : M31 = value
                    Case 9 : M32 = value
                    Case 10 : M33 = value
                    Case 11 : M34 = value
                    Case 12 : M41 = value
                    Case 13 : M42 = value
                    Case 14 : M43 = value
                    Case Else : M44 = value
                End Select
            End Set
        End Property

        Public Shared ReadOnly Property Identity As Matrix
            Get
                Dim m As New Matrix
                m.M11 = 1 : m.M22 = 1 : m.M33 = 1 : m.M44 = 1
                Return m
            End Get
        End Property

        Public Shared Operator *(a As Matrix, b As Matrix) As Matrix
            Dim r As New Matrix
            For i = 0 To 3
                For j = 0 To 3
                    Dim s As Single = 0
                    For k = 0 To 3
                        s += a.Item(i, k) * b.Item(k, j)
                    Next
                    r.Item(i, j) = s
                Next
            Next
            Return r
        End Operator

        Public Shared Function Transpose(m As Matrix) As Matrix
            Dim r As New Matrix
            For i = 0 To 3
                For j = 0 To 3
                    r.Item(i, j) = m.Item(j, i)
                Next
            Next
            Return r
        End Function

        ''' <summary>Gauss-Jordan inverse with partial pivoting; a singular matrix gives all zeros.</summary>
        Public Shared Function Invert(m As Matrix) As Matrix
            Dim a(3, 7) As Double
            For i = 0 To 3
                For j = 0 To 3
                    a(i, j) = m.Item(i, j)
                Next
                a(i, 4 + i) = 1
            Next
            For c = 0 To 3
                Dim p = c
                For r = c + 1 To 3
                    If Math.Abs(a(r, c)) > Math.Abs(a(p, c)) Then p = r
                Next
                If a(p, c) = 0 Then Return New Matrix
                If p <> c Then
                    For j = 0 To 7
                        Dim t = a(c, j) : a(c, j) = a(p, j) : a(p, j) = t
                    Next
                End If
                Dim d = a(c, c)
                For j = 0 To 7
                    a(c, j) /= d
                Next
                For r = 0 To 3
                    If r <> c AndAlso a(r, c) <> 0 Then
                        Dim f = a(r, c)
                        For j = 0 To 7
                            a(r, j) -= f * a(c, j)
                        Next
                    End If
                Next
            Next
            Dim res As New Matrix
            For i = 0 To 3
                For j = 0 To 3
                    res.Item(i, j) = CSng(a(i, 4 + j))
                Next
            Next
            Return res
        End Function

        Public Shared Function Translation(x As Single, y As Single, z As Single) As Matrix
            Dim m = Identity
            m.M41 = x : m.M42 = y : m.M43 = z
            Return m
        End Function

        Public Shared Function RotationX(angle As Single) As Matrix
            Dim c = CSng(Math.Cos(angle)), s = CSng(Math.Sin(angle))
            Dim m = Identity
            m.M22 = c : m.M23 = s
            m.M32 = -s : m.M33 = c
            Return m
        End Function

        Public Shared Function RotationY(angle As Single) As Matrix
            Dim c = CSng(Math.Cos(angle)), s = CSng(Math.Sin(angle))
            Dim m = Identity
            m.M11 = c : m.M13 = -s
            m.M31 = s : m.M33 = c
            Return m
        End Function

        ''' <summary>Roll about Z, then pitch about X, then yaw about Y.</summary>
        Public Shared Function RotationYawPitchRoll(yaw As Single, pitch As Single, roll As Single) As Matrix
            Return RotationQuaternion(Quaternion.RotationYawPitchRoll(yaw, pitch, roll))
        End Function

        Public Shared Function RotationQuaternion(q As Quaternion) As Matrix
            Dim xx = q.X * q.X, yy = q.Y * q.Y, zz = q.Z * q.Z
            Dim xy = q.X * q.Y, zw = q.Z * q.W, zx = q.Z * q.X
            Dim yw = q.Y * q.W, yz = q.Y * q.Z, xw = q.X * q.W
            Dim m = Identity
            m.M11 = 1 - 2 * (yy + zz) : m.M12 = 2 * (xy + zw) : m.M13 = 2 * (zx - yw)
            m.M21 = 2 * (xy - zw) : m.M22 = 1 - 2 * (zz + xx) : m.M23 = 2 * (yz + xw)
            m.M31 = 2 * (zx + yw) : m.M32 = 2 * (yz - xw) : m.M33 = 1 - 2 * (yy + xx)
            Return m
        End Function

        Private Shared Function LookAt(xaxis As Vector3, yaxis As Vector3, zaxis As Vector3, eye As Vector3) As Matrix
            Dim m = Identity
            m.M11 = xaxis.X : m.M12 = yaxis.X : m.M13 = zaxis.X
            m.M21 = xaxis.Y : m.M22 = yaxis.Y : m.M23 = zaxis.Y
            m.M31 = xaxis.Z : m.M32 = yaxis.Z : m.M33 = zaxis.Z
            m.M41 = -Vector3.Dot(xaxis, eye) : m.M42 = -Vector3.Dot(yaxis, eye) : m.M43 = -Vector3.Dot(zaxis, eye)
            Return m
        End Function

        ''' <summary>Left-handed view: the camera looks along +Z.</summary>
        Public Shared Function LookAtLH(eye As Vector3, target As Vector3, up As Vector3) As Matrix
            Dim z = Vector3.Normalize(target - eye)
            Dim x = Vector3.Normalize(Vector3.Cross(up, z))
            Return LookAt(x, Vector3.Cross(z, x), z, eye)
        End Function

        ''' <summary>Right-handed view: the camera looks along -Z.</summary>
        Public Shared Function LookAtRH(eye As Vector3, target As Vector3, up As Vector3) As Matrix
            Dim z = Vector3.Normalize(eye - target)
            Dim x = Vector3.Normalize(Vector3.Cross(up, z))
            Return LookAt(x, Vector3.Cross(z, x), z, eye)
        End Function

        ''' <summary>Depth 0 at znear, 1 at zfar.</summary>
        Public Shared Function PerspectiveFovLH(fov As Single, aspect As Single, znear As Single, zfar As Single) As Matrix
            Dim yScale = CSng(1.0 / Math.Tan(fov * 0.5))
            Dim m As New Matrix
            m.M11 = yScale / aspect : m.M22 = yScale
            m.M33 = zfar / (zfar - znear) : m.M34 = 1
            m.M43 = -znear * zfar / (zfar - znear)
            Return m
        End Function

        Public Shared Function PerspectiveFovRH(fov As Single, aspect As Single, znear As Single, zfar As Single) As Matrix
            Dim yScale = CSng(1.0 / Math.Tan(fov * 0.5))
            Dim m As New Matrix
            m.M11 = yScale / aspect : m.M22 = yScale
            m.M33 = zfar / (znear - zfar) : m.M34 = -1
            m.M43 = znear * zfar / (znear - zfar)
            Return m
        End Function

        Public Shared Function OrthoLH(width As Single, height As Single, znear As Single, zfar As Single) As Matrix
            Dim m = Identity
            m.M11 = 2 / width : m.M22 = 2 / height
            m.M33 = 1 / (zfar - znear) : m.M43 = znear / (znear - zfar)
            Return m
        End Function

        Public Shared Function OrthoRH(width As Single, height As Single, znear As Single, zfar As Single) As Matrix
            Dim m = Identity
            m.M11 = 2 / width : m.M22 = 2 / height
            m.M33 = 1 / (znear - zfar) : m.M43 = znear / (znear - zfar)
            Return m
        End Function
    End Structure

    ''' <summary>Rotation quaternion; a * b means rotate by a, then by b (as Matrix order).</summary>
    <StructLayout(LayoutKind.Sequential, Pack:=4)>
    Public Structure Quaternion
        Public X As Single
        Public Y As Single
        Public Z As Single
        Public W As Single

        Public Sub New(x As Single, y As Single, z As Single, w As Single)
            Me.X = x
            Me.Y = y
            Me.Z = z
            Me.W = w
        End Sub

        Public Shared ReadOnly Property Identity As Quaternion
            Get
                Return New Quaternion(0, 0, 0, 1)
            End Get
        End Property

        Public Shared Function Normalize(q As Quaternion) As Quaternion
            Dim l = CSng(Math.Sqrt(q.X * q.X + q.Y * q.Y + q.Z * q.Z + q.W * q.W))
            If l = 0 Then Return q
            Return New Quaternion(q.X / l, q.Y / l, q.Z / l, q.W / l)
        End Function

        Public Shared Function RotationYawPitchRoll(yaw As Single, pitch As Single, roll As Single) As Quaternion
            Dim sy = Math.Sin(yaw * 0.5), cy = Math.Cos(yaw * 0.5)
            Dim sp = Math.Sin(pitch * 0.5), cp = Math.Cos(pitch * 0.5)
            Dim sr = Math.Sin(roll * 0.5), cr = Math.Cos(roll * 0.5)
            Return New Quaternion(CSng(cy * sp * cr + sy * cp * sr),
                                  CSng(sy * cp * cr - cy * sp * sr),
                                  CSng(cy * cp * sr - sy * sp * cr),
                                  CSng(cy * cp * cr + sy * sp * sr))
        End Function

        ''' <summary>The Hamilton product b·a: the rotation a followed by the rotation b.</summary>
        Public Shared Operator *(a As Quaternion, b As Quaternion) As Quaternion
            Return New Quaternion(b.W * a.X + b.X * a.W + b.Y * a.Z - b.Z * a.Y,
                                  b.W * a.Y - b.X * a.Z + b.Y * a.W + b.Z * a.X,
                                  b.W * a.Z + b.X * a.Y - b.Y * a.X + b.Z * a.W,
                                  b.W * a.W - b.X * a.X - b.Y * a.Y - b.Z * a.Z)
        End Operator
    End Structure

    ''' <summary>A colour with components 0..1, stored Red, Green, Blue, Alpha (float4 rgba);
    ''' the constructor takes alpha first.</summary>
    <StructLayout(LayoutKind.Sequential, Pack:=4)>
    Public Structure Color4
        Public Red As Single
        Public Green As Single
        Public Blue As Single
        Public Alpha As Single

        Public Sub New(alpha As Single, red As Single, green As Single, blue As Single)
            Me.Alpha = alpha
            Me.Red = red
            Me.Green = green
            Me.Blue = blue
        End Sub

        ''' <summary>From a packed 0xAARRGGBB value.</summary>
        Public Sub New(argb As Integer)
            Alpha = ((argb >> 24) And 255) / 255.0F
            Red = ((argb >> 16) And 255) / 255.0F
            Green = ((argb >> 8) And 255) / 255.0F
            Blue = (argb And 255) / 255.0F
        End Sub

        Public Sub New(color As System.Drawing.Color)
            Me.New(color.ToArgb())
        End Sub

        Public Shared Widening Operator CType(color As System.Drawing.Color) As Color4
            Return New Color4(color)
        End Operator
        Public Shared Narrowing Operator CType(color As Color4) As Vector3
            Return New Vector3(color.Red, color.Green, color.Blue)
        End Operator
        ''' <summary>Red, green, blue from X, Y, Z; alpha 1.</summary>
        Public Shared Narrowing Operator CType(v As Vector3) As Color4
            Return New Color4(1.0F, v.X, v.Y, v.Z)
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.CurrentCulture, "A:{0} R:{1} G:{2} B:{3}", Alpha, Red, Green, Blue)
        End Function
    End Structure

    Public Structure Ray
        Public Position As Vector3
        Public Direction As Vector3
        Public Sub New(position As Vector3, direction As Vector3)
            Me.Position = position
            Me.Direction = direction
        End Sub
    End Structure

End Namespace
