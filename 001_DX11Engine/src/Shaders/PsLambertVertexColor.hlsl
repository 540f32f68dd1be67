// PsLambertVertexColor: vertex colour lit by the frame's light (Lambert) plus ambient.
#include "FRAME"

struct PS_IN { float4 pH : SV_Position; float3 nW : NORMAL; float3 c : COLOR; };

float4 PShader(PS_IN i) : SV_Target
{
    float diffuse = saturate(dot(normalize(i.nW), normalize(DirToLight)));
    return float4(i.c * (AmbientIntensity + LightColor.rgb * diffuse), 1.0f);
}
