Imports SlimDX

Public Module Material9Type
    ' Compatible with old XModel D3DMATERIAL9 structure
    Public Structure Material9
        Public Diffuse As Color4
        Public Ambient As Color4
        Public Specular As Color4
        Public Emissive As Color4
        Public Power As Single
    End Structure
    ' Compatible with D3DFVFCUSTOMVERTEX of numerous tutorials
    Public Structure Material9x
        Public MatD3D As Material9
        Public TextureFilename As String
    End Structure
End Module
