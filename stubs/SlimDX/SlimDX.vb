' Stand-in for SlimDX (DirectX for .NET): real vector/matrix maths, plain device objects.
