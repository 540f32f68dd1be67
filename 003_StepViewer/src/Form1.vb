' Declares the state of a form that renders through DX11Engine: a timer, the device, scene and
' mouse provider, the model data, the marker and icon objects, and the Direct2D/DirectWrite
' resources for drawing the X, Y and Z labels.
Imports DX11Engine
Imports SlimDX

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because it is declared WithEvents, handlers in the other part of this partial class can bind
    ''' to the timer's events with Handles clauses.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    Private _DX11Device As DX11Engine.DX11Device
    Private _DisableRenderMethod As Boolean
    Private _Scene As DX11Engine.Scene5
    Private _MouseProvider As DX11Engine.MouseProvider
    Private _ModelGeometry As GeometryData
    Private _ModelKanten1 As Kanten1Data
    Private _ModelKanten1b As Kanten1bData
    Private startx_old, starty_old As Integer
    Private _NodeMarker As NodeMarker
    Private _AxisSphere As DX11Engine.AxisSphere
    Private _UcsIcon As DX11Engine.UcsIcon
    ''' <summary>
    ''' Each icon axis has its own vector and colour field, in the same X, Y, Z order as the three
    ''' label layouts.
    ''' </summary>
    Private _UcsIconX As Vector3
    Private _UcsIconY As Vector3
    Private _UcsIconZ As Vector3
    Private _UcsIconColorX As Drawing.Color
    Private _UcsIconColorY As Drawing.Color
    Private _UcsIconColorZ As Drawing.Color
    Private _D2DTarget As SlimDX.Direct2D.RenderTarget
    Private _D2DBrush As SlimDX.Direct2D.SolidColorBrush
    Private _DWFont1 As SlimDX.DirectWrite.TextFormat
    Private _DWLabelX As SlimDX.DirectWrite.TextLayout
    Private _DWLabelY As SlimDX.DirectWrite.TextLayout
    Private _DWLabelZ As SlimDX.DirectWrite.TextLayout

    Dim _SelectedFacet As Integer
    Dim _SelectedVertex As Integer

    Private components As System.ComponentModel.IContainer

End Class
