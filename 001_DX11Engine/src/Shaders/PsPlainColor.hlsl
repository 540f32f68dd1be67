// PsPlainColor: the material's diffuse colour, opaque.
#include "MATERIAL"

float4 PShader(float4 pH : SV_Position) : SV_Target
{
    return float4(MatDiffuse.rgb, 1.0f);
}
