// VsPT_NDC: PositionTextured vertex already in normalized device coordinates -> clip position, UV.
struct VS_IN { float3 P : POSITION; float2 T : TEXCOORD; };
struct VS_OUT { float4 pH : SV_Position; float2 t : TEXCOORD; };

VS_OUT VShader(VS_IN v)
{
    VS_OUT o;
    o.pH = float4(v.P, 1.0f);
    o.t = v.T;
    return o;
}
