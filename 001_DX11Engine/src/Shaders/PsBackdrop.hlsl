// PsBackdrop: the backdrop image on its screen quad.
Texture2D Tex : register(t0);
SamplerState Samp : register(s0);

struct PS_IN { float4 pH : SV_Position; float2 t : TEXCOORD; };

float4 PShader(PS_IN i) : SV_Target
{
    return Tex.Sample(Samp, i.t);
}
