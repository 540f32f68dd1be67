// PsPlainColorAlpha: the material's diffuse colour with its alpha.
#include "MATERIAL"

float4 PShader(float4 pH : SV_Position) : SV_Target
{
    return MatDiffuse;
}
