// #include "FRAME": PerFrameBuffer, slot b0 (VS, GS, PS), 112 bytes.
// Matrices arrive in SlimDX order (row vectors), so mul(v, M) with row_major.
cbuffer PerFrame : register(b0)
{
    row_major float4x4 ViewProj;
    float4 LightColor;
    float3 DirToLight;
    float AmbientIntensity;
    float3 EyePosition;
    float Frame;
};
