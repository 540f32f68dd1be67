// VsPC_NDC: PositionColored vertex already in normalized device coordinates -> clip position, colour.
struct VS_IN { float3 P : POSITION; float3 C : COLOR; };
struct VS_OUT { float4 pH : SV_Position; float3 c : COLOR; };

VS_OUT VShader(VS_IN v)
{
    VS_OUT o;
    o.pH = float4(v.P, 1.0f);
    o.c = v.C;
    return o;
}
