// VsPNC_pHnW: PositionNormalColored vertex in world space -> clip position, world normal.
#include "FRAME"

struct VS_IN { float3 P : POSITION; float3 N : NORMAL; float3 C : COLOR; };
struct VS_OUT { float4 pH : SV_Position; float3 nW : NORMAL; };

VS_OUT VShader(VS_IN v)
{
    VS_OUT o;
    o.pH = mul(float4(v.P, 1.0f), ViewProj);
    o.nW = v.N;
    return o;
}
