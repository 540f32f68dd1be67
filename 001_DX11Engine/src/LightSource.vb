' Describes light data as structures packed with Pack 1 and sequential layout, so the fields lie
' back to back with no padding and the bytes follow the field order. Each Color4 holds four
' Singles, 16 bytes, and each Vector3 is followed by a Single to fill 16 bytes. DirectionalLight
' is 64 bytes, PointLight 80, SpotLight 96 and SimpleLight 32, so every size is a multiple of 16.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class LightSource
    'Directional light.
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, pack:=1)>
    Public Structure DirectionalLight
        Dim Ambient As Color4
        Dim Diffuse As Color4
        Dim Specular As Color4
        Dim Direction As Vector3
        Dim AmbientIntensity As Single
    End Structure

    'Point light.
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, pack:=1)>
    Public Structure PointLight
        Dim Ambient As Color4
        Dim Diffuse As Color4
        Dim Specular As Color4
        Dim Position As Vector3
        Dim Range As Single
        Dim Attenuation As Vector3
        Dim AmbientIntensity As Single
    End Structure

    'Spot light.
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, pack:=1)>
    Public Structure SpotLight
        Dim Ambient As Color4
        Dim Diffuse As Color4
        Dim Specular As Color4
        Dim Position As Vector3
        Dim Range As Single
        Dim Direction As Vector3
        Dim Spot As Single
        Dim Attenuation As Vector3
        Dim AmbientIntensity As Single
    End Structure

    'Simple light - no specular. Includes the ambient info. *Currently testing using even in a phong context.
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, pack:=1)>
    Public Structure SimpleLight
        ''' <summary>
        ''' Diffuse plus the Direction and AmbientIntensity pair fill two 16-byte rows.
        ''' </summary>
        Dim Diffuse As Color4
        Dim Direction As Vector3
        Dim AmbientIntensity As Single
    End Structure
End Class
