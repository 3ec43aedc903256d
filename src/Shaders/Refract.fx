// Refract.fx: the glass lens's refraction effect (Direct3D 9, shader model 3).
// The lens's texture stages, as World.vb sets them: 0 the normal map, 1 the refraction surface
// (the scene behind the lens), 2 the backface surface (the lens's back-face normals), both
// surfaces drawn with the main camera, so a pixel finds its own place in them from its screen
// position.

// Set by World.vb, from the keys in InputManager.vb
bool dispersion = true;     // red, green and blue refract by different amounts
bool reflection = true;     // adds the specular highlight of the material and the light
bool backfaces = true;      // the outgoing ray bends again at the lens's back face
int backfaceStyle = 0;      // 0: the back face bends the ray further, 1: it bends it back
float bumpiness = 0.5;      // 0..1: how much the normal map bends the surface normal
float refractivity = 1.0;   // 0..1: how far the scene behind the lens is offset

// Set by the engine
float4x4 worldViewProjection : WORLDVIEWPROJECTION;
float4x4 worldView : WORLDVIEW;
float4x4 world : WORLD;
float3 cameraPosition : CAMERAPOSITION;
float3 lightDirection : LIGHTDIR0_DIRECTION;
float4 materialDiffuse : DIFFUSE;
float4 materialSpecular : SPECULAR;
float materialPower : POWER;

sampler normalMap : register(s0);
sampler refractionSurface : register(s1);
sampler backfaceSurface : register(s2);

// The largest offset, as a share of the screen, at full refractivity
static const float maxOffset = 0.1;

struct VertexInput
{
    float4 position : POSITION;
    float3 normal : NORMAL;
    float2 uv : TEXCOORD0;
};

struct LensVertex
{
    float4 position : POSITION;
    float4 screen : TEXCOORD0;      // clip-space position, for the surfaces' lookups
    float3 viewNormal : TEXCOORD1;  // the normal as the camera sees it
    float3 worldNormal : TEXCOORD2;
    float3 toCamera : TEXCOORD3;
    float2 uv : TEXCOORD4;
};

// Both passes: the lens's position on screen and its normals
LensVertex LensVS(VertexInput input)
{
    LensVertex output;
    output.position = mul(input.position, worldViewProjection);
    output.screen = output.position;
    output.viewNormal = mul(input.normal, (float3x3)worldView);
    output.worldNormal = mul(input.normal, (float3x3)world);
    output.toCamera = cameraPosition - mul(input.position, world).xyz;
    output.uv = input.uv;
    return output;
}

// A clip-space position as a texture coordinate of the render surfaces
float2 ScreenUV(float4 screen)
{
    return screen.xy / screen.w * float2(0.5, -0.5) + 0.5;
}

// Pass 0: the lens
float4 LensPS(LensVertex input) : COLOR
{
    float2 screen = ScreenUV(input.screen);

    // The surface normal, bent by the normal map
    float3 bump = tex2D(normalMap, input.uv).xyz * 2 - 1;
    float3 normal = normalize(normalize(input.viewNormal) + float3(bump.xy, 0) * bumpiness);

    // The incoming ray's offset
    float2 offset = normal.xy * refractivity * maxOffset;

    // The outgoing ray's offset, from the back face's normal
    if (backfaces)
    {
        float2 back = (tex2D(backfaceSurface, screen).xy * 2 - 1) * refractivity * maxOffset;
        offset += (backfaceStyle == 0) ? back : -back;
    }

    // The scene behind the lens, each colour offset apart with dispersion
    float3 colour;
    if (dispersion)
    {
        colour.r = tex2D(refractionSurface, screen + offset * 0.9).r;
        colour.g = tex2D(refractionSurface, screen + offset).g;
        colour.b = tex2D(refractionSurface, screen + offset * 1.1).b;
    }
    else
    {
        colour = tex2D(refractionSurface, screen + offset).rgb;
    }
    colour *= materialDiffuse.rgb;

    // The specular highlight of the directional light
    if (reflection)
    {
        float3 halfway = normalize(normalize(input.toCamera) - lightDirection);
        colour += materialSpecular.rgb * pow(saturate(dot(normalize(input.worldNormal), halfway)), materialPower);
    }
    return float4(colour, 1);
}

// Pass 1: the back faces' normals, as colours, for the backface surface
float4 BackfacePS(LensVertex input) : COLOR
{
    return float4(normalize(input.viewNormal) * 0.5 + 0.5, 1);
}

technique Refract
{
    pass Lens
    {
        VertexShader = compile vs_3_0 LensVS();
        PixelShader = compile ps_3_0 LensPS();
    }
    pass Backfaces
    {
        VertexShader = compile vs_3_0 LensVS();
        PixelShader = compile ps_3_0 BackfacePS();
    }
}
