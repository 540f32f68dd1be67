// #include "VIEWPORT": ViewportDataBuffer, slot b5 (GS), 32 bytes.
cbuffer ViewportData : register(b5)
{
    float2 ViewportSize;
    float2 NdcPixelSize;
    float LineHalfWidth;
    float PathHalfWidth;
    float Reserved1;
    float Reserved2;
};
