// PsLambertTexture: texture colour lit by the frame's light (Lambert) plus ambient.
#include "FRAME"

Texture2D Tex : register(t0);
SamplerState Samp : register(s0);

struct PS_IN { float4 pH : SV_Position; float3 nW : NORMAL; float2 t : TEXCOORD; };

float4 PShader(PS_IN i) : SV_Target
{
    float4 tex = Tex.Sample(Samp, i.t);
    float diffuse = saturate(dot(normalize(i.nW), normalize(DirToLight)));
    return float4(tex.rgb * (AmbientIntensity + LightColor.rgb * diffuse), tex.a);
}
