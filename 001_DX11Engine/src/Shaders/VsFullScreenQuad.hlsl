// VsFullScreenQuad: no vertex input; vertices 0..3 of a triangle strip cover the screen.
struct VS_OUT { float4 pH : SV_Position; float2 t : TEXCOORD; };

VS_OUT VShader(uint id : SV_VertexID)
{
    VS_OUT o;
    o.t = float2(id & 1, id >> 1);
    o.pH = float4(o.t.x * 2.0f - 1.0f, 1.0f - o.t.y * 2.0f, 0.0f, 1.0f);
    return o;
}
