// #include "LIGHTS": BasicLightsBuffer, slot b4 (PS), 192 bytes.
// Direction is the way the light travels (LightSource.DirectionalLight).
struct DirectionalLight
{
    float4 Ambient;
    float4 Diffuse;
    float4 Specular;
    float3 Direction;
    float AmbientIntensity;
};

cbuffer BasicLights : register(b4)
{
    DirectionalLight DirLight1;
    DirectionalLight DirLight2;
    DirectionalLight DirLight3;
};
