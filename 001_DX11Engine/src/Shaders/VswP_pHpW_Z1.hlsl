// VswP_pHpW_Z1: PositionOnly vertex in object space -> clip position at depth 1, world position.
#include "OBJECT"

struct VS_IN { float3 P : POSITION; };
struct VS_OUT { float4 pH : SV_Position; float3 pW : WORLDPOS; };

VS_OUT VShader(VS_IN v)
{
    VS_OUT o;
    o.pH = mul(float4(v.P, 1.0f), WorldViewProj).xyww;
    o.pW = mul(float4(v.P, 1.0f), World).xyz;
    return o;
}
