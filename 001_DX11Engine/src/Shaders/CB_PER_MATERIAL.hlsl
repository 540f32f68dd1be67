// #include "MATERIAL": PerMaterialBuffer, slot b2 (PS), 144 bytes.
// Offsets spelled out: MatPad0 and UseTexture fill the register of MatSpecPower, as Pack:=1 does.
cbuffer PerMaterial : register(b2)
{
    float4 MatAmbient : packoffset(c0);
    float4 MatDiffuse : packoffset(c1);
    float4 MatSpecular : packoffset(c2);
    float4 MatEmissive : packoffset(c3);
    float MatSpecPower : packoffset(c4.x);
    float2 MatPad0 : packoffset(c4.y);
    uint UseTexture : packoffset(c4.w);
    row_major float4x4 UVTransform : packoffset(c5);
};
