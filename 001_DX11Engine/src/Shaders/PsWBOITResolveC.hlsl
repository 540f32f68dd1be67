// PsWBOITResolveC: average of the accumulated colours (t0 rgb / t0 a); alpha is the revealage (t1),
// which the resolve blend state uses to keep that share of the opaque image.
Texture2D Accum : register(t0);
Texture2D Reveal : register(t1);

float4 PShader(float4 pH : SV_Position) : SV_Target
{
    int3 p = int3(pH.xy, 0);
    float4 a = Accum.Load(p);
    return float4(a.rgb / max(a.a, 1e-5f), Reveal.Load(p).r);
}
