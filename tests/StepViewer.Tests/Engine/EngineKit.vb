Imports System.Reflection
Imports DX11Engine
Imports SlimDX.Direct3D11

''' <summary>What the engine tests share: a device and the floats of a buffer an object built.</summary>
Public Module EngineKit
    Public Function NewDevice() As DX11Device
        Return New DX11Device({FeatureLevel.Level_11_0}, DeviceCreationFlags.None, True)
    End Function

    ''' <summary>The private Buffer field of obj, read back as floats.</summary>
    Public Function BufferFloats(obj As Object, Optional field As String = "_VertexBuffer") As Single()
        Dim bytes = BufferBytes(obj, field)
        Dim f(bytes.Length \ 4 - 1) As Single
        System.Buffer.BlockCopy(bytes, 0, f, 0, f.Length * 4)
        Return f
    End Function

    ''' <summary>The private Buffer field _IndexBuffer of obj read back as 32-bit indices.</summary>
    Public Function BufferIndices(obj As Object) As Integer()
        Dim bytes = BufferBytes(obj, "_IndexBuffer")
        Return Enumerable.Range(0, bytes.Length \ 4).Select(Function(i) BitConverter.ToInt32(bytes, i * 4)).ToArray()
    End Function

    ''' <summary>The bytes of the private Buffer field of obj (declared on obj's type or a base).</summary>
    Private Function BufferBytes(obj As Object, field As String) As Byte()
        Dim t = obj.GetType()
        Dim fi As FieldInfo = Nothing
        Do While fi Is Nothing
            fi = t.GetField(field, BindingFlags.NonPublic Or BindingFlags.Instance)
            t = t.BaseType
        Loop
        Return DirectCast(fi.GetValue(obj), SlimDX.Direct3D11.Buffer).Data
    End Function
End Module
