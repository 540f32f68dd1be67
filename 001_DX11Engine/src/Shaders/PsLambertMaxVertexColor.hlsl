// PsLambertMaxVertexColor: vertex colour lit by the frame's light, the brighter of ambient and
// Lambert, so a fully lit pixel shows the vertex colour itself.
#include "FRAME"

struct PS_IN { float4 pH : SV_Position; float3 nW : NORMAL; float3 c : COLOR; };

float4 PShader(PS_IN i) : SV_Target
{
    float diffuse = saturate(dot(normalize(i.nW), normalize(DirToLight)));
    return float4(i.c * max(AmbientIntensity, diffuse), 1.0f);
}
