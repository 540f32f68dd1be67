// GsLine_pHc: widens each coloured line to a quad LineHalfWidth pixels to either side.
#include "VIEWPORT"

struct GS_IO { float4 pH : SV_Position; float3 c : COLOR; };

[maxvertexcount(4)]
void GShader(line GS_IO v[2], inout TriangleStream<GS_IO> quad)
{
    // Line direction in pixels, then its normal as an offset in NDC.
    float2 d = normalize((v[1].pH.xy / v[1].pH.w - v[0].pH.xy / v[0].pH.w) / NdcPixelSize);
    float2 n = float2(-d.y, d.x) * LineHalfWidth * NdcPixelSize;
    GS_IO o;
    for (int i = 0; i < 2; i++)
    {
        o = v[i];
        o.pH.xy = v[i].pH.xy + n * v[i].pH.w;
        quad.Append(o);
        o.pH.xy = v[i].pH.xy - n * v[i].pH.w;
        quad.Append(o);
    }
}
