// VsP_pHpW_Z1: PositionOnly vertex in world space -> clip position at depth 1, world position.
#include "FRAME"

struct VS_IN { float3 P : POSITION; };
struct VS_OUT { float4 pH : SV_Position; float3 pW : WORLDPOS; };

VS_OUT VShader(VS_IN v)
{
    VS_OUT o;
    o.pH = mul(float4(v.P, 1.0f), ViewProj).xyww;
    o.pW = v.P;
    return o;
}
