Imports SlimDX
Imports SlimDX.Direct3D11
Imports System.Runtime.InteropServices

''' <summary>
''' Each structure below is paired by name with a VertexLayout value. StrideSize and
''' GetInputElements both switch on that value, so adding a layout means adding a structure and a
''' case in both methods; otherwise StrideSize returns 0 and GetInputElements returns Nothing for
''' it.
''' </summary>
Public Class CustomVertex
    ''' <summary>
    ''' Pack:=1 removes padding, so Marshal.SizeOf equals the sum of the field sizes: one
    ''' Vector3 gives 12 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure PositionOnly
        Public Position As Vector3
    End Structure

    ''' <summary>
    ''' Color is three floats to match R32G32B32_Float, so the size is 12 + 12 = 24 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure PositionColored
        Public Position As Vector3
        Public Color As Vector3
    End Structure

    ''' <summary>
    ''' Two Vector3 fields with no padding give 12 + 12 = 24 bytes. That is the same stride as
    ''' PositionColored; only the second semantic differs.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure PositionNormal
        Public Position As Vector3
        Public Normal As Vector3
    End Structure

    ''' <summary>
    ''' 12 bytes of position plus 8 bytes of texture coordinate gives 20 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure PositionTextured
        Public Position As Vector3
        Public TexCoord As Vector2
    End Structure

    ''' <summary>
    ''' Three Vector3 fields with no padding give 12 + 12 + 12 = 36 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure PositionNormalColored
        Public Position As Vector3
        Public Normal As Vector3
        Public Color As Vector3
    End Structure

    ''' <summary>
    ''' 12 + 12 + 8 = 32 bytes. The Vector2 must stay last, because GetInputElements lists TEXCOORD
    ''' last for this layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure PositionNormalTextured
        Public Position As Vector3
        Public Normal As Vector3
        Public TexCoord As Vector2
    End Structure

    ''' <summary>
    ''' 12 + 12 + 12 + 8 = 44 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure PositionNormalColoredTextured
        Public Position As Vector3
        Public Normal As Vector3
        Public Color As Vector3
        Public TexCoord As Vector2
    End Structure

    ''' <summary>
    ''' Returns the byte size of one vertex for the layout, or 0 for a layout not listed here.
    ''' </summary>
    Public Shared Function StrideSize(ByVal layout As VertexLayoutType.VertexLayout) As Integer
        ' Each size is measured from the marshalled structure rather than written as a constant,
        ' so a field added to a structure changes the stride here automatically. The matching
        ' GetInputElements case must still be updated by hand.
        Select Case layout
            Case VertexLayoutType.VertexLayout.PositionOnly
                Return Marshal.SizeOf(Of PositionOnly)()

            Case VertexLayoutType.VertexLayout.PositionColored
                Return Marshal.SizeOf(Of PositionColored)()

            Case VertexLayoutType.VertexLayout.PositionNormal
                Return Marshal.SizeOf(Of PositionNormal)()

            Case VertexLayoutType.VertexLayout.PositionTextured
                Return Marshal.SizeOf(Of PositionTextured)()

            Case VertexLayoutType.VertexLayout.PositionNormalColored
                Return Marshal.SizeOf(Of PositionNormalColored)()

            Case VertexLayoutType.VertexLayout.PositionNormalTextured
                Return Marshal.SizeOf(Of PositionNormalTextured)()

            Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                Return Marshal.SizeOf(Of PositionNormalColoredTextured)()

            ' No listed structure has a size of 0, so a caller can tell an unknown layout from a
            ' real stride by testing for it.
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' AppendAligned places each element right after the previous one. Element order must
    ''' therefore match the field order of the matching structure above, or the shader reads the
    ''' wrong bytes. Semantic names must match the vertex shader's input.
    ''' </summary>
    Public Shared Function GetInputElements(ByVal layout As VertexLayoutType.VertexLayout) As InputElement()
        Select Case layout
            Case VertexLayoutType.VertexLayout.PositionOnly
                ' The arguments are semantic name, semantic index, format, byte offset and input
                ' slot. The first element sits at offset 0, and every element in this method uses
                ' slot 0, so all attributes are read interleaved from one vertex buffer.
                Return New InputElement() {
                    New InputElement("POSITION", 0, SlimDX.DXGI.Format.R32G32B32_Float, 0, 0)}

            ' COLOR is read as three floats at offset 12, so the Color field carries three
            ' components with no fourth.
            Case VertexLayoutType.VertexLayout.PositionColored
                Return New InputElement() {
                    New InputElement("POSITION", 0, SlimDX.DXGI.Format.R32G32B32_Float, 0, 0),
                    New InputElement("COLOR", 0, SlimDX.DXGI.Format.R32G32B32_Float, InputElement.AppendAligned, 0)}

            Case VertexLayoutType.VertexLayout.PositionNormal
                Return New InputElement() {
                    New InputElement("POSITION", 0, SlimDX.DXGI.Format.R32G32B32_Float, 0, 0),
                    New InputElement("NORMAL", 0, SlimDX.DXGI.Format.R32G32B32_Float, InputElement.AppendAligned, 0)}

            ' R32G32_Float is two floats, or 8 bytes, which matches the Vector2 TexCoord.
            ' AppendAligned places it at offset 12, giving a 20-byte vertex.
            Case VertexLayoutType.VertexLayout.PositionTextured
                Return New InputElement() {
                    New InputElement("POSITION", 0, SlimDX.DXGI.Format.R32G32B32_Float, 0, 0),
                    New InputElement("TEXCOORD", 0, SlimDX.DXGI.Format.R32G32_Float, InputElement.AppendAligned, 0)}

            ' The offsets resolve to 0, 12 and 24, and the vertex ends at 36 bytes, the
            ' PositionNormalColored size.
            Case VertexLayoutType.VertexLayout.PositionNormalColored
                Return New InputElement() {
                    New InputElement("POSITION", 0, SlimDX.DXGI.Format.R32G32B32_Float, 0, 0),
                    New InputElement("NORMAL", 0, SlimDX.DXGI.Format.R32G32B32_Float, InputElement.AppendAligned, 0),
                    New InputElement("COLOR", 0, SlimDX.DXGI.Format.R32G32B32_Float, InputElement.AppendAligned, 0)}

            ' The offsets resolve to 0, 12 and 24, and the vertex ends at 24 + 8 = 32 bytes, the
            ' PositionNormalTextured size.
            Case VertexLayoutType.VertexLayout.PositionNormalTextured
                Return New InputElement() {
                    New InputElement("POSITION", 0, SlimDX.DXGI.Format.R32G32B32_Float, 0, 0),
                    New InputElement("NORMAL", 0, SlimDX.DXGI.Format.R32G32B32_Float, InputElement.AppendAligned, 0),
                    New InputElement("TEXCOORD", 0, SlimDX.DXGI.Format.R32G32_Float, InputElement.AppendAligned, 0)}

            ' AppendAligned resolves the offsets to 0, 12, 24 and 36. The last element ends at 36
            ' + 8 = 44, which equals what StrideSize returns for this layout.
            Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                Return New InputElement() {
                    New InputElement("POSITION", 0, SlimDX.DXGI.Format.R32G32B32_Float, 0, 0),
                    New InputElement("NORMAL", 0, SlimDX.DXGI.Format.R32G32B32_Float, InputElement.AppendAligned, 0),
                    New InputElement("COLOR", 0, SlimDX.DXGI.Format.R32G32B32_Float, InputElement.AppendAligned, 0),
                    New InputElement("TEXCOORD", 0, SlimDX.DXGI.Format.R32G32_Float, InputElement.AppendAligned, 0)}

            ' CreateNewInputLayout reports this Nothing as UnsupportedLayout.
            Case Else
                Return Nothing
        End Select
    End Function
End Class
