''' <summary>
''' Lists the status codes that the engine's classes store in LastError, with OK = 0 and every
''' failure nonzero. Codes are grouped by area, and each group's first member has an explicit value,
''' mostly a multiple of ten. A member without a value takes the previous member's value plus one,
''' so RasterizerStateCreationFailed = 47 gives BlendStateCreationFailed = 48. Inserting a member
''' inside a group shifts the numbers of all later members up to the next explicit value. As
''' written, no two members share a value.
''' </summary>
Public Module EngineResultType
    Public Enum EngineResult
        ' General
        OK = 0
        InvalidDevice
        InvalidContext
        InvalidBuffer
        InvalidBufferOrContext
        InvalidManagement
        InvalidDescription
        InvalidParameter
        InvalidNullDevice
        UnsupportedLayout

        ' Buffers
        BufferCreationFailed = 10
        BufferUpdateFailed
        BufferResizeFailed

        ' Resources
        ResourceCreationFailed = 20
        ResourceUpdateFailed
        ResourceResizeFaild

        ' SwapChain
        SwapChainCreationFailed = 30
        SwapChainResizeFailed

        ' Render targets 
        RenderTargetViewCreationFailed = 40
        RenderTargetViewResizeFailed
        RenderTargetCreationFailed
        RenderTargetResizeFailed

        ' Stage states
        RasterizerStateCreationFailed = 47
        BlendStateCreationFailed

        ' Depth & stencil targets
        DepthTargetCreationFailed = 50
        DepthTargetResizeFailed

        ' Depth & stencil states
        DepthStateCreationFailed = 57

        ' Stage objects
        InputLayoutCreationFailed = 60
        VertexShaderCreationFailed
        PixelShaderCreationFailed
        GeometryShaderCreationFailed
        ComputeShaderCreationFailed
        SamplerStateCreationFailed = 66

        ' Predefined geometry
        VertexBufferCreationFailed = 70
        IndexBufferCreationFailed
        InvalidVertexOrIndexBuffer
        InvalidVertexBuffer
        InvalidIndexBuffer

        ' File errors
        NoFile = 80
        FileNotFound
        WriteProteced
        UnsupportedFileFormat
        InvalidFileFormat
        NoDataFound
        NoOrInvalidData

        ' Others
        NoAdapterFound = 90
        D3D11DeviceCreationFailed
        D3D10DeviceCreationFailed
        NullDeviceCreationFailed
        FactoryCreationFailed
        ParameterOutOfRange
        InvalidArgument
        InvalidFunctionCall
        Exception
        Unknown
    End Enum
End Module
