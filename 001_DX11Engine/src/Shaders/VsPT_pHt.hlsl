// VsPT_pHt: PositionTextured vertex in world space -> clip position, UV.
#include "FRAME"

struct VS_IN { float3 P : POSITION; float2 T : TEXCOORD; };
struct VS_OUT { float4 pH : SV_Position; float2 t : TEXCOORD; };

VS_OUT VShader(VS_IN v)
{
    VS_OUT o;
    o.pH = mul(float4(v.P, 1.0f), ViewProj);
    o.t = v.T;
    return o;
}
