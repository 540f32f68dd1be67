// VsPC_pHc: PositionColored vertex in world space -> clip position, colour.
#include "FRAME"

struct VS_IN { float3 P : POSITION; float3 C : COLOR; };
struct VS_OUT { float4 pH : SV_Position; float3 c : COLOR; };

VS_OUT VShader(VS_IN v)
{
    VS_OUT o;
    o.pH = mul(float4(v.P, 1.0f), ViewProj);
    o.c = v.C;
    return o;
}
