// PsBackground: the background quad's vertex colour.
struct PS_IN { float4 pH : SV_Position; float3 c : COLOR; };

float4 PShader(PS_IN i) : SV_Target
{
    return float4(i.c, 1.0f);
}
