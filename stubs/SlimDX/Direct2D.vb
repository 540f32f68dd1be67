' Stand-in for SlimDX.Direct2D (2D drawing on a DXGI surface): factory, render target, brushes.
' A plain stand-in: the drawing calls are accepted and nothing is drawn.
' Written from the callers in 001_DX11Engine and 003_StepViewer (Form1's Direct2D overlay).
Imports System.Drawing

Namespace SlimDX.Direct2D

    Public Enum FactoryType
        SingleThreaded = 0
    End Enum

    Public Enum DebugLevel
        Information = 3
    End Enum

    Public Enum FeatureLevel
        Direct3D10 = &HA000
    End Enum

    Public Enum AlphaMode
        Premultiplied = 1
    End Enum

    Public Enum RenderTargetType
        Hardware = 2
    End Enum

    <Flags>
    Public Enum RenderTargetUsage
        None = 0
    End Enum

    Public Structure PixelFormat
        Public Property Format As DXGI.Format
        Public Property AlphaMode As AlphaMode
        Public Sub New(format As DXGI.Format, alphaMode As AlphaMode)
            Me.Format = format
            Me.AlphaMode = alphaMode
        End Sub
    End Structure

    Public Structure RenderTargetProperties
        Public Property Type As RenderTargetType
        Public Property PixelFormat As PixelFormat
        Public Property Usage As RenderTargetUsage
        Public Property MinimumFeatureLevel As FeatureLevel
    End Structure

    Public Class Factory
        Inherits ComObject
        Public Sub New(factoryType As FactoryType, debugLevel As DebugLevel)
        End Sub
    End Class

    Public Class RenderTarget
        Inherits ComObject

        ''' <summary>
        ''' FromDXGI ignores the surface and properties and returns an unbound target, while in
        ''' SlimDX the target draws onto that surface.
        ''' </summary>
        Public Shared Function FromDXGI(factory As Factory, surface As DXGI.Surface, properties As RenderTargetProperties) As RenderTarget
            Return New RenderTarget()
        End Function

        Public Sub BeginDraw()
        End Sub
        ''' <summary>
        ''' EndDraw always reports success here, while Direct2D reports drawing errors from it.
        ''' </summary>
        Public Function EndDraw() As Result
            Return New Result
        End Function
        Public Sub Clear(color As Color4)
        End Sub
        Public Sub DrawTextLayout(origin As PointF, textLayout As DirectWrite.TextLayout, defaultBrush As Brush)
        End Sub
        Public Sub DrawText(text As String, textFormat As DirectWrite.TextFormat, layoutRectangle As RectangleF, defaultBrush As Brush)
        End Sub
    End Class

    Public MustInherit Class Brush
        Inherits ComObject
    End Class

    Public Class SolidColorBrush
        Inherits Brush
        Public Property Color As Color4
        Public Sub New(renderTarget As RenderTarget, color As Color4)
            Me.Color = color
        End Sub
    End Class

End Namespace
