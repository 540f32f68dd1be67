// PsLambertColorWBOIT: material colour lit as in PsLambertColor.
// Weighted blended OIT: target 0 sums colour*w and w, target 1 takes alpha for the revealage.
#include "FRAME"
#include "MATERIAL"

struct PS_IN { float4 pH : SV_Position; float3 nW : NORMAL; };
struct PS_OUT { float4 accum : SV_Target0; float4 reveal : SV_Target1; };

PS_OUT PShader(PS_IN i)
{
    float4 c = float4(MatAmbient.rgb * AmbientIntensity + MatDiffuse.rgb * LightColor.rgb * saturate(dot(normalize(i.nW), normalize(DirToLight))), MatDiffuse.a);
    // Weight: alpha, times more for nearer depth (pH.z in 0..1).
    float w = c.a * clamp(3e3f * pow(1.0f - i.pH.z, 3.0f), 1e-2f, 3e3f);
    PS_OUT o;
    o.accum = float4(c.rgb * w, w);
    o.reveal = c.a;
    return o;
}
