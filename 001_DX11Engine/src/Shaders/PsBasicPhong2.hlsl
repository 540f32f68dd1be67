// PsBasicPhong2: material lit by DirLight2 of the basic lights (ambient, Lambert diffuse, Phong specular).
#include "FRAME"
#include "MATERIAL"
#include "LIGHTS"

struct PS_IN { float4 pH : SV_Position; float3 pW : WORLDPOS; float3 nW : NORMAL; };

float3 Phong(DirectionalLight l, float3 n, float3 v)
{
    float3 d = normalize(l.Direction);
    float3 c = MatAmbient.rgb * l.Ambient.rgb * l.AmbientIntensity + MatDiffuse.rgb * l.Diffuse.rgb * saturate(dot(n, -d));
    return c + MatSpecular.rgb * l.Specular.rgb * pow(saturate(dot(reflect(d, n), v)), MatSpecPower);
}

float4 PShader(PS_IN i) : SV_Target
{
    float3 n = normalize(i.nW);
    float3 v = normalize(EyePosition - i.pW);
    return float4(MatEmissive.rgb + Phong(DirLight2, n, v), MatDiffuse.a);
}
