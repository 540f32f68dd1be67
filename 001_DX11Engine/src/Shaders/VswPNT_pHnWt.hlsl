// VswPNT_pHnWt: PositionNormalTextured vertex in object space -> clip position, world normal, UV.
#include "OBJECT"

struct VS_IN { float3 P : POSITION; float3 N : NORMAL; float2 T : TEXCOORD; };
struct VS_OUT { float4 pH : SV_Position; float3 nW : NORMAL; float2 t : TEXCOORD; };

VS_OUT VShader(VS_IN v)
{
    VS_OUT o;
    o.pH = mul(float4(v.P, 1.0f), WorldViewProj);
    o.nW = mul(v.N, (float3x3)WorldInvTranspose);
    o.t = v.T;
    return o;
}
