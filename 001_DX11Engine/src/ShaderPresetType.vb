''' <summary>
''' Names shader configurations by number. ShaderPreset lists them all, grouped by tens: plain
''' colors from 0, diffuse from 10, textured at 20, diffuse and specular from 31, line strips from
''' 40, and weighted blended order-independent transparency from 50. ShaderPreset1 to ShaderPreset5
''' each repeat some of these names with the same values, so converting by integer keeps each name.
''' ShaderPreset2 and ShaderPreset3 are identical, as are ShaderPreset1 and ShaderPreset5.
''' </summary>
Public Module ShaderPresetType
    Public Enum ShaderPreset
        ' Pure colors
        PlainColor = 0
        PlainVertexColor

        ' Colors/textures with plain directional diffuse lighting
        DiffuseColor = 10
        DiffuseVertexColor
        MaxVertexColor
        DiffuseTextured = 20

        ' Basic diffuse & specular lighting
        BasicDiffuse = 31
        BasicPhong

        ' Color for line strips
        PlainColorLine = 40
        PlainVertexColorLine

        ' Weighted blended order-independent transparency
        WBOITPlainColor = 50
        WBOITDiffuseColor = 52
        WBOITDiffuseVertexColor = 53
    End Enum

    Public Enum ShaderPreset1
        PlainColor = 0
        PlainVertexColor
        DiffuseColor = 10
        DiffuseVertexColor
        MaxVertexColor
        ' Color for line strips
        PlainColorLine = 40
        PlainVertexColorLine
    End Enum
    Public Enum ShaderPreset2
        PlainColor = 0
        PlainVertexColor
        DiffuseColor = 10
        DiffuseTextured = 20
    End Enum
    Public Enum ShaderPreset3
        PlainColor = 0
        PlainVertexColor
        DiffuseColor = 10
        DiffuseTextured = 20
    End Enum
    Public Enum ShaderPreset4
        PlainColor = 0
        PlainVertexColor
        DiffuseColor = 10
        DiffuseTextured = 20
        BasicDiffuse = 31
        BasicPhong
    End Enum
    Public Enum ShaderPreset5
        PlainColor = 0
        PlainVertexColor
        DiffuseColor = 10
        DiffuseVertexColor
        MaxVertexColor
        ' Color for line strips
        PlainColorLine = 40
        PlainVertexColorLine
    End Enum
End Module
