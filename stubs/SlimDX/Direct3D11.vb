' Stand-in for SlimDX.Direct3D11 (Direct3D 11 device, context, resources, states, shaders).
' A plain stand-in: objects construct, accept their calls and dispose; nothing is drawn.
' Buffers keep their bytes (from the DataStream they were created with, and from
' DeviceContext.UpdateSubresource) so that the geometry the engine builds can be read back;
' the context lists the frame's DrawIndexed calls.
' Written from the callers in 001_DX11Engine and 003_StepViewer; only the members they call.
Imports SlimDX.D3DCompiler

Namespace SlimDX.Direct3D11

    Public Enum FeatureLevel
        Level_10_0 = &HA000
        Level_10_1 = &HA100
        Level_11_0 = &HB000
    End Enum

    <Flags>
    Public Enum DeviceCreationFlags
        None = 0
    End Enum

    <Flags>
    Public Enum BindFlags
        VertexBuffer = 1
        IndexBuffer = 2
        ConstantBuffer = 4
        ShaderResource = 8
        RenderTarget = 32
        DepthStencil = 64
    End Enum

    <Flags>
    Public Enum CpuAccessFlags
        None = 0
    End Enum

    <Flags>
    Public Enum ResourceOptionFlags
        None = 0
        KeyedMutex = 256
    End Enum

    Public Enum ResourceUsage
        [Default] = 0
    End Enum

    Public Enum BlendOperation
        Add = 1
    End Enum

    Public Enum BlendOption
        Zero = 1
        One = 2
        InverseSourceColor = 4
        SourceAlpha = 5
        InverseSourceAlpha = 6
        DestinationAlpha = 7
    End Enum

    <Flags>
    Public Enum ColorWriteMaskFlags
        Red = 1
        Green = 2
        Blue = 4
        All = 15
    End Enum

    Public Enum Comparison
        Never = 1
        Less = 2
        LessEqual = 4
    End Enum

    Public Enum CullMode
        None = 1
    End Enum

    Public Enum FillMode
        Wireframe = 2
        Solid = 3
    End Enum

    <Flags>
    Public Enum DepthStencilClearFlags
        Depth = 1
        Stencil = 2
    End Enum

    Public Enum DepthStencilViewDimension
        Texture2D = 3
    End Enum

    <Flags>
    Public Enum DepthStencilViewFlags
        None = 0
    End Enum

    Public Enum DepthWriteMask
        All = 1
    End Enum

    Public Enum Filter
        MinMagMipLinear = &H15
        Anisotropic = &H55
    End Enum

    Public Enum TextureAddressMode
        Wrap = 1
    End Enum

    Public Enum PrimitiveTopology
        LineList = 2
        TriangleList = 4
        TriangleStrip = 5
    End Enum

    Public Class Device
        Inherits ComObject
        Public ReadOnly Property FeatureLevel As FeatureLevel
        Public ReadOnly Property ImmediateContext As DeviceContext

        Public Sub New(adapter As DXGI.Adapter, flags As DeviceCreationFlags, ParamArray featureLevels() As FeatureLevel)
            ' The first requested level is taken without testing the hardware, or Level_11_0 when
            ' none is given, while Direct3D 11 tries each listed level in order and keeps the
            ' first the device supports.
            _FeatureLevel = If(featureLevels IsNot Nothing AndAlso featureLevels.Length > 0, featureLevels(0), FeatureLevel.Level_11_0)
            _ImmediateContext = New DeviceContext()
        End Sub
    End Class

    Public Class DeviceContext
        Inherits ComObject
        Public ReadOnly Property InputAssembler As New InputAssemblerWrapper
        Public ReadOnly Property VertexShader As New ShaderStageWrapper(Of VertexShader)
        Public ReadOnly Property GeometryShader As New ShaderStageWrapper(Of GeometryShader)
        Public ReadOnly Property PixelShader As New PixelShaderWrapper
        Public ReadOnly Property Rasterizer As New RasterizerWrapper
        Public ReadOnly Property OutputMerger As New OutputMergerWrapper

        Public Sub ClearRenderTargetView(view As RenderTargetView, color As Color4)
        End Sub
        ''' <summary>First index and index count of each DrawIndexed call since the depth buffer was last cleared (the frame's start).</summary>
        Public ReadOnly Property DrawnIndexed As New List(Of Integer())
        Public Sub ClearDepthStencilView(view As DepthStencilView, flags As DepthStencilClearFlags, depth As Single, stencil As Byte)
            DrawnIndexed.Clear()
        End Sub
        Public Sub Draw(vertexCount As Integer, startVertexLocation As Integer)
        End Sub
        ''' <summary>
        ''' baseVertexLocation is not recorded, so entries of DrawnIndexed cannot show it.
        ''' </summary>
        Public Sub DrawIndexed(indexCount As Integer, startIndexLocation As Integer, baseVertexLocation As Integer)
            DrawnIndexed.Add({startIndexLocation, indexCount})
        End Sub

        ''' <summary>Copies the bytes of the box's stream (from its start) into the buffer.</summary>
        Public Sub UpdateSubresource(source As DataBox, resource As Resource, subresource As Integer)
            ' Only Buffer targets are written here. A texture, a null box or stream, and the
            ' subresource index are ignored without error, and bytes past the shorter of the two
            ' lengths stay as they were. Direct3D 11 copies into the given subresource of any
            ' resource.
            Dim b = TryCast(resource, Buffer)
            If b Is Nothing OrElse source Is Nothing OrElse source.Data Is Nothing Then Return
            Dim n = Math.Min(b.Data.Length, source.Data.Data.Length)
            System.Buffer.BlockCopy(source.Data.Data, 0, b.Data, 0, n)
        End Sub
    End Class

    Public Class InputAssemblerWrapper
        Public Property InputLayout As InputLayout
        Public Property PrimitiveTopology As PrimitiveTopology
        Public Sub SetVertexBuffers(slot As Integer, binding As VertexBufferBinding)
        End Sub
        Public Sub SetIndexBuffer(indexBuffer As Buffer, format As DXGI.Format, offset As Integer)
        End Sub
    End Class

    ''' <summary>A shader stage of the context (vertex, geometry, pixel): its shader and constant buffers.</summary>
    Public Class ShaderStageWrapper(Of TShader)
        Public Sub [Set](shader As TShader)
        End Sub
        Public Sub SetConstantBuffer(constantBuffer As Buffer, slot As Integer)
        End Sub
    End Class

    Public Class PixelShaderWrapper
        Inherits ShaderStageWrapper(Of PixelShader)
        Public Sub SetSampler(sampler As SamplerState, slot As Integer)
        End Sub
        Public Sub SetShaderResource(resourceView As ShaderResourceView, slot As Integer)
        End Sub
    End Class

    Public Class RasterizerWrapper
        Public Property State As RasterizerState
        Public Sub SetViewports(ParamArray viewports() As Viewport)
        End Sub
    End Class

    Public Class OutputMergerWrapper
        Public Property BlendState As BlendState
        Public Property DepthStencilState As DepthStencilState
        Public Sub SetTargets(depthStencilView As DepthStencilView, ParamArray renderTargetViews() As RenderTargetView)
        End Sub
    End Class

    Public Structure Viewport
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property MinZ As Single
        Public Property MaxZ As Single
        Public Sub New(x As Single, y As Single, width As Single, height As Single)
            Me.New(x, y, width, height, 0, 1)
        End Sub
        Public Sub New(x As Single, y As Single, width As Single, height As Single, minZ As Single, maxZ As Single)
            Me.X = x
            Me.Y = y
            Me.Width = width
            Me.Height = height
            Me.MinZ = minZ
            Me.MaxZ = maxZ
        End Sub
    End Structure

    Public MustInherit Class Resource
        Inherits ComObject
        ''' <summary>The swap chain's back buffer.</summary>
        Public Shared Function FromSwapChain(Of T As Resource)(swapChain As DXGI.SwapChain, index As Integer) As T
            ' Each call returns a new, empty Texture2D and ignores the swap chain and index, while
            ' SlimDX returns the swap chain's own back buffer.
            Return CType(CObj(New Texture2D(Nothing, New Texture2DDescription())), T)
        End Function
    End Class

    Public Structure BufferDescription
        Public Property SizeInBytes As Integer
        Public Property Usage As ResourceUsage
        Public Property BindFlags As BindFlags
        Public Property CpuAccessFlags As CpuAccessFlags
        Public Property OptionFlags As ResourceOptionFlags
    End Structure

    ''' <summary>Keeps SizeInBytes bytes: those of the stream it was made from, or zeros.</summary>
    Public Class Buffer
        Inherits Resource
        Public ReadOnly Property Description As BufferDescription
        ''' <summary>The buffer's bytes (read back by tests).</summary>
        Public ReadOnly Property Data As Byte()

        Public Sub New(device As Device, description As BufferDescription)
            _Description = description
            _Data = New Byte(description.SizeInBytes - 1) {}
        End Sub

        Public Sub New(device As Device, data As DataStream, description As BufferDescription)
            Me.New(device, description)
            System.Buffer.BlockCopy(data.Data, 0, _Data, 0, Math.Min(_Data.Length, data.Data.Length))
        End Sub
    End Class

    Public Structure Texture2DDescription
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property MipLevels As Integer
        Public Property ArraySize As Integer
        Public Property Format As DXGI.Format
        Public Property SampleDescription As DXGI.SampleDescription
        Public Property Usage As ResourceUsage
        Public Property BindFlags As BindFlags
        Public Property CpuAccessFlags As CpuAccessFlags
        Public Property OptionFlags As ResourceOptionFlags
    End Structure

    Public Class Texture2D
        Inherits Resource
        Public Sub New(device As Device, description As Texture2DDescription)
        End Sub
    End Class

    Public Class RenderTargetView
        Inherits ComObject
        Public Sub New(device As Device, resource As Resource)
        End Sub
    End Class

    Public Structure DepthStencilViewDescription
        Public Property Format As DXGI.Format
        Public Property Dimension As DepthStencilViewDimension
        Public Property Flags As DepthStencilViewFlags
        Public Property MipSlice As Integer
        Public Property FirstArraySlice As Integer
        Public Property ArraySize As Integer
    End Structure

    Public Class DepthStencilView
        Inherits ComObject
        Public Sub New(device As Device, resource As Resource, description As DepthStencilViewDescription)
        End Sub
    End Class

    Public Class ShaderResourceView
        Inherits ComObject
        Public Sub New(device As Device, resource As Resource)
        End Sub
        ''' <summary>Stand-in: checks that the file exists; the image is not read.</summary>
        Public Shared Function FromFile(device As Device, fileName As String) As ShaderResourceView
            If Not IO.File.Exists(fileName) Then Throw New IO.FileNotFoundException("ShaderResourceView.FromFile: file not found.", fileName)
            Return New ShaderResourceView(device, Nothing)
        End Function
    End Class

    Public Structure RenderTargetBlendDescription
        Public Property BlendEnable As Boolean
        Public Property SourceBlend As BlendOption
        Public Property DestinationBlend As BlendOption
        Public Property BlendOperation As BlendOperation
        Public Property SourceBlendAlpha As BlendOption
        Public Property DestinationBlendAlpha As BlendOption
        Public Property BlendOperationAlpha As BlendOperation
        Public Property RenderTargetWriteMask As ColorWriteMaskFlags
    End Structure

    Public Class BlendStateDescription
        Public Property AlphaToCoverageEnable As Boolean
        Public Property IndependentBlendEnable As Boolean
        Public ReadOnly Property RenderTargets As RenderTargetBlendDescription() = New RenderTargetBlendDescription(7) {}
    End Class

    Public Class BlendState
        Inherits ComObject
        ''' <summary>
        ''' The description is neither checked nor kept, here and in the other FromDescription
        ''' functions below, while Direct3D 11 refuses an invalid description with an error.
        ''' </summary>
        Public Shared Function FromDescription(device As Device, description As BlendStateDescription) As BlendState
            Return New BlendState()
        End Function
    End Class

    Public Structure DepthStencilStateDescription
        Public Property IsDepthEnabled As Boolean
        Public Property DepthWriteMask As DepthWriteMask
        Public Property DepthComparison As Comparison
        Public Property IsStencilEnabled As Boolean
    End Structure

    Public Class DepthStencilState
        Inherits ComObject
        Public Shared Function FromDescription(device As Device, description As DepthStencilStateDescription) As DepthStencilState
            Return New DepthStencilState()
        End Function
    End Class

    Public Structure RasterizerStateDescription
        Public Property FillMode As FillMode
        Public Property CullMode As CullMode
        Public Property IsFrontCounterclockwise As Boolean
        Public Property DepthBias As Integer
    End Structure

    Public Class RasterizerState
        Inherits ComObject
        Public Shared Function FromDescription(device As Device, description As RasterizerStateDescription) As RasterizerState
            Return New RasterizerState()
        End Function
    End Class

    Public Structure SamplerDescription
        Public Property Filter As Filter
        Public Property AddressU As TextureAddressMode
        Public Property AddressV As TextureAddressMode
        Public Property AddressW As TextureAddressMode
        Public Property MaximumAnisotropy As Integer
        Public Property ComparisonFunction As Comparison
        Public Property MinimumLod As Single
        Public Property MaximumLod As Single
    End Structure

    Public Class SamplerState
        Inherits ComObject
        Public Shared Function FromDescription(device As Device, description As SamplerDescription) As SamplerState
            Return New SamplerState()
        End Function
    End Class

    Public Structure InputElement
        Public Property SemanticName As String
        Public Property SemanticIndex As Integer
        Public Property Format As DXGI.Format
        Public Property AlignedByteOffset As Integer
        Public Property Slot As Integer
        Public Shared ReadOnly Property AppendAligned As Integer
            Get
                Return -1
            End Get
        End Property
        Public Sub New(name As String, index As Integer, format As DXGI.Format, offset As Integer, slot As Integer)
            SemanticName = name
            SemanticIndex = index
            Me.Format = format
            AlignedByteOffset = offset
            Me.Slot = slot
        End Sub
    End Structure

    Public Class InputLayout
        Inherits ComObject
        ''' <summary>
        ''' The signature is ignored, so elements that don't match the shader are accepted, while
        ''' Direct3D 11 fails to create a layout whose elements don't match the shader's input
        ''' signature.
        ''' </summary>
        Public Sub New(device As Device, signature As ShaderSignature, elements() As InputElement)
        End Sub
    End Class

    Public Structure VertexBufferBinding
        Public Property Buffer As Buffer
        Public Property Stride As Integer
        Public Property Offset As Integer
        Public Sub New(vertexBuffer As Buffer, stride As Integer, offset As Integer)
            Buffer = vertexBuffer
            Me.Stride = stride
            Me.Offset = offset
        End Sub
    End Structure

    Public Class VertexShader
        Inherits ComObject
        ''' <summary>
        ''' Any bytecode is accepted here and in the other shader constructors, while Direct3D 11
        ''' fails on bytecode that is not a valid shader of that kind.
        ''' </summary>
        Public Sub New(device As Device, bytecode As ShaderBytecode)
        End Sub
    End Class

    Public Class PixelShader
        Inherits ComObject
        Public Sub New(device As Device, bytecode As ShaderBytecode)
        End Sub
    End Class

    Public Class GeometryShader
        Inherits ComObject
        Public Sub New(device As Device, bytecode As ShaderBytecode)
        End Sub
    End Class

    Public Class ComputeShader
        Inherits ComObject
        Public Sub New(device As Device, bytecode As ShaderBytecode)
        End Sub
    End Class

End Namespace
