// PsCubeMap2: the cube map seen from the eye through the sky sphere.
#include "FRAME"

TextureCube Sky : register(t0);
SamplerState Samp : register(s0);

struct PS_IN { float4 pH : SV_Position; float3 pW : WORLDPOS; };

float4 PShader(PS_IN i) : SV_Target
{
    return Sky.Sample(Samp, normalize(i.pW - EyePosition));
}
