// #include "OBJECT": PerObjectBuffer, slot b1 (VS), 192 bytes.
cbuffer PerObject : register(b1)
{
    row_major float4x4 World;
    row_major float4x4 WorldInvTranspose;
    row_major float4x4 WorldViewProj;
};
