// PsBasicLambert13: material lit by DirLight1 and DirLight3 of the basic lights (ambient and Lambert diffuse).
#include "MATERIAL"
#include "LIGHTS"

struct PS_IN { float4 pH : SV_Position; float3 nW : NORMAL; };

float3 Lambert(DirectionalLight l, float3 n)
{
    return MatAmbient.rgb * l.Ambient.rgb * l.AmbientIntensity + MatDiffuse.rgb * l.Diffuse.rgb * saturate(dot(n, -normalize(l.Direction)));
}

float4 PShader(PS_IN i) : SV_Target
{
    float3 n = normalize(i.nW);
    return float4(MatEmissive.rgb + Lambert(DirLight1, n) + Lambert(DirLight3, n), MatDiffuse.a);
}
