// VswPNC_pH: PositionNormalColored vertex in object space -> clip position.
#include "OBJECT"

struct VS_IN { float3 P : POSITION; float3 N : NORMAL; float3 C : COLOR; };
struct VS_OUT { float4 pH : SV_Position; };

VS_OUT VShader(VS_IN v)
{
    VS_OUT o;
    o.pH = mul(float4(v.P, 1.0f), WorldViewProj);
    return o;
}
