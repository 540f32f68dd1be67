// PsLambertColor: material colour lit by the frame's light (Lambert) plus ambient.
#include "FRAME"
#include "MATERIAL"

struct PS_IN { float4 pH : SV_Position; float3 nW : NORMAL; };

float4 PShader(PS_IN i) : SV_Target
{
    float diffuse = saturate(dot(normalize(i.nW), normalize(DirToLight)));
    return float4(MatAmbient.rgb * AmbientIntensity + MatDiffuse.rgb * LightColor.rgb * diffuse, MatDiffuse.a);
}
