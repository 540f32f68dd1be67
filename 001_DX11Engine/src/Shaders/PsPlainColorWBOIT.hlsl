// PsPlainColorWBOIT: the material's diffuse colour and alpha.
// Weighted blended OIT: target 0 sums colour*w and w, target 1 takes alpha for the revealage.
#include "MATERIAL"

struct PS_IN { float4 pH : SV_Position; };
struct PS_OUT { float4 accum : SV_Target0; float4 reveal : SV_Target1; };

PS_OUT PShader(PS_IN i)
{
    float4 c = MatDiffuse;
    // Weight: alpha, times more for nearer depth (pH.z in 0..1).
    float w = c.a * clamp(3e3f * pow(1.0f - i.pH.z, 3.0f), 1e-2f, 3e3f);
    PS_OUT o;
    o.accum = float4(c.rgb * w, w);
    o.reveal = c.a;
    return o;
}
