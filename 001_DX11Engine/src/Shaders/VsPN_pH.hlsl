// VsPN_pH: PositionNormal vertex in world space -> clip position.
#include "FRAME"

struct VS_IN { float3 P : POSITION; float3 N : NORMAL; };
struct VS_OUT { float4 pH : SV_Position; };

VS_OUT VShader(VS_IN v)
{
    VS_OUT o;
    o.pH = mul(float4(v.P, 1.0f), ViewProj);
    return o;
}
