Imports System.Reflection
Imports DX11Engine
Imports SlimDX.Direct3D11

''' <summary>What the engine tests share: a device and the floats of a buffer an object built.</summary>
Public Module EngineKit
    Public Function NewDevice(Optional sharedDX10 As Boolean = True) As DX11Device
        Return New DX11Device({FeatureLevel.Level_11_0}, DeviceCreationFlags.None, sharedDX10)
    End Function

    ''' <summary>The private Buffer field of obj (declared on obj's type or a base), read back as floats.</summary>
    Public Function BufferFloats(obj As Object, Optional field As String = "_VertexBuffer") As Single()
        Dim t = obj.GetType()
        Dim fi As FieldInfo = Nothing
        Do While fi Is Nothing
            fi = t.GetField(field, BindingFlags.NonPublic Or BindingFlags.Instance)
            t = t.BaseType
        Loop
        Dim bytes = DirectCast(fi.GetValue(obj), SlimDX.Direct3D11.Buffer).Data
        Dim f(bytes.Length \ 4 - 1) As Single
        System.Buffer.BlockCopy(bytes, 0, f, 0, f.Length * 4)
        Return f
    End Function

    ''' <summary>The private Buffer field of obj read back as 32-bit (or 16-bit) indices.</summary>
    Public Function BufferIndices(obj As Object, Optional sixteenBit As Boolean = False) As Integer()
        Dim t = obj.GetType()
        Dim fi As FieldInfo = Nothing
        Do While fi Is Nothing
            fi = t.GetField("_IndexBuffer", BindingFlags.NonPublic Or BindingFlags.Instance)
            t = t.BaseType
        Loop
        Dim bytes = DirectCast(fi.GetValue(obj), SlimDX.Direct3D11.Buffer).Data
        If sixteenBit Then
            Return Enumerable.Range(0, bytes.Length \ 2).Select(Function(i) CInt(BitConverter.ToUInt16(bytes, i * 2))).ToArray()
        End If
        Return Enumerable.Range(0, bytes.Length \ 4).Select(Function(i) BitConverter.ToInt32(bytes, i * 4)).ToArray()
    End Function
End Module
