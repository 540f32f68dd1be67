' Keeps two string-keyed tables of shader resource views, one for diffuse maps and one for normal
' maps, each loaded from an image file on the device. Adding a map loads the file into a view and
' stores the view under its key. Apply then binds the diffuse and normal views registered under
' one key to pixel-shader slots 0 and 1. The class owns every stored view: removing a key,
' clearing a table or disposing the instance disposes the views. Load failures are written to the
' console and recorded in LastError rather than thrown.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class TextureManagement
    Inherits IsDisposable
#Region "TextureManagement Constrcutors"
    ''' <summary>
    ''' Without a device the constructor returns before the dictionaries exist; Dispose checks for
    ''' that case.
    ''' </summary>
    Public Sub New(dX11Device As DX11Device, Optional verbose As Boolean = False)
        If dX11Device Is Nothing Then
            _LastError = EngineResult.InvalidDevice
            Console.WriteLine("TextureManagement.New: Invalid device.")
            Return
        End If

        _D3D11Device = dX11Device.D3D11Device
        _D3D11Context = _D3D11Device.ImmediateContext
        _Verbose = verbose
        _DicDiffuseMap = New Dictionary(Of String, ShaderResourceView)()
        _DicNormalMap = New Dictionary(Of String, ShaderResourceView)()

        If _Verbose Then _
            Console.WriteLine("TextureManagement: Diffuse and normal map database initialized.")
    End Sub
#End Region
#Region "TextureManagement Destructors"
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposed Then
            ' With a null device there are no dictionaries to go through.
            If disposing AndAlso _DicDiffuseMap IsNot Nothing Then
                For Each kvp As KeyValuePair(Of String, ShaderResourceView) In _DicDiffuseMap
                    If kvp.Value IsNot Nothing Then
                        kvp.Value.Dispose()
                    End If
                Next
                ' Release com objects
                For Each kvp As KeyValuePair(Of String, ShaderResourceView) In _DicNormalMap
                    If kvp.Value IsNot Nothing Then
                        kvp.Value.Dispose()
                    End If
                Next
            End If
        End If

        ' Add class finalizer if unmanaged resources are added.
        MyBase.Dispose(disposing)
    End Sub
#End Region
#Region "TextureManagement Implementation"
    Private _D3D11Device As Device
    Private _D3D11Context As DeviceContext

    ''' <summary>
    ''' The diffuse view goes to pixel-shader slot 0 and the normal view to slot 1. If a key is
    ''' missing from one table, that slot keeps whatever was bound before, which may be a view from
    ''' an earlier Apply.
    ''' </summary>
    Public Sub Apply(key As String)
        Dim rv As ShaderResourceView = Nothing
        If _DicDiffuseMap.TryGetValue(key, rv) Then
            _D3D11Context.PixelShader.SetShaderResource(rv, 0)
        End If
        Dim nm As ShaderResourceView = Nothing
        If _DicNormalMap.TryGetValue(key, nm) Then
            _D3D11Context.PixelShader.SetShaderResource(nm, 1)
        End If
    End Sub

    ''' <summary>
    ''' Resets LastError to OK first, so afterwards it reports only on this file. When loading
    ''' fails, CreateShaderResourceView returns Nothing and nothing is added.
    ''' </summary>
    Public Sub AddDiffuseMap(key As String, textureFileName As String)
        _LastError = EngineResult.OK

        If _DicDiffuseMap.ContainsKey(key) Then
        End If

        Dim rv As ShaderResourceView = CreateShaderResourceView(textureFileName)
        If rv IsNot Nothing Then
            ' Dictionary.Add requires a new key and throws ArgumentException for one that is
            ' already present.
            _DicDiffuseMap.Add(key, rv)
            If _Verbose Then _
                Console.WriteLine("TextureManagement: New diffuse map: " + key.ToString() + ", " + textureFileName)
        End If
    End Sub
    ''' <summary>
    ''' Every view is disposed before the table is cleared, so no entry is left pointing at a
    ''' released view.
    ''' </summary>
    Public Sub RemoveAllDiffuseMaps()
        For Each kvp As KeyValuePair(Of String, ShaderResourceView) In _DicDiffuseMap
            If kvp.Value IsNot Nothing Then kvp.Value.Dispose()
        Next
        _DicDiffuseMap.Clear()
        If _Verbose Then _
            Console.WriteLine("TextureManagement: All diffuse maps removed.")
    End Sub
    ''' <summary>
    ''' An unknown key is ignored without logging or error. The view is disposed before its entry is
    ''' removed.
    ''' </summary>
    Public Sub RemoveDiffuseMap(key As String)
        If _DicDiffuseMap.ContainsKey(key) Then
            If _DicDiffuseMap(key) IsNot Nothing Then _DicDiffuseMap(key).Dispose()
            _DicDiffuseMap.Remove(key)
            If _Verbose Then _
                Console.WriteLine("TextureManagement: Diffuse map " + key + " removed.")
        End If
    End Sub

    ''' <summary>
    ''' Works like AddDiffuseMap on the normal-map table, including the LastError reset and skipping
    ''' Add when loading fails.
    ''' </summary>
    Public Sub AddNormaleMap(key As String, textureFileName As String)
        _LastError = EngineResult.OK

        If _DicNormalMap.ContainsKey(key) Then
        End If

        Dim rv As ShaderResourceView = CreateShaderResourceView(textureFileName)
        If rv IsNot Nothing Then
            _DicNormalMap.Add(key, rv)
            If _Verbose Then _
                Console.WriteLine("TextureManagement: New normal map: " + key.ToString() + ", " + textureFileName)
        End If
    End Sub
    ''' <summary>
    ''' Disposes and clears in the same order as RemoveAllDiffuseMaps, on the normal-map table.
    ''' </summary>
    Public Sub RemoveAllNormalMaps()
        For Each kvp As KeyValuePair(Of String, ShaderResourceView) In _DicNormalMap
            If kvp.Value IsNot Nothing Then kvp.Value.Dispose()
        Next
        _DicNormalMap.Clear()
        If _Verbose Then _
            Console.WriteLine("TextureManagement: All normal maps removed.")
    End Sub
    Public Sub RemoveNormalMap(key As String)
        If _DicNormalMap.ContainsKey(key) Then
            If _DicNormalMap(key) IsNot Nothing Then _DicNormalMap(key).Dispose()
            _DicNormalMap.Remove(key)
            If _Verbose Then _
                Console.WriteLine("TextureManagement: Normal map " + key + " removed.")
        End If
    End Sub

    ''' <summary>
    ''' FromFile reads the image, creates the texture and its view in one call. Any exception, such
    ''' as a missing or unreadable file, is caught, recorded as ResourceCreationFailed and turned
    ''' into a Nothing result.
    ''' </summary>
    Private Function CreateShaderResourceView(textureFileName As String) As ShaderResourceView
        Dim rv As ShaderResourceView = Nothing
        Try
            rv = ShaderResourceView.FromFile(_D3D11Device, textureFileName)
        Catch ex As Exception
            _LastError = EngineResult.ResourceCreationFailed
            Console.WriteLine("TextureManagement.CreateShaderResourceView: Error: " + ex.ToString())
        End Try
        Return rv
    End Function
#End Region
#Region "TextureManagement Declarations"
    ''' <summary>
    ''' Controls only the logging of initialization, adds and removals; errors are written to the
    ''' console whatever its value.
    ''' </summary>
    Private _Verbose As Boolean = False
    Public Property Verbose As Boolean
        Get
            Return _Verbose
        End Get
        Set(value As Boolean)
            _Verbose = value
        End Set
    End Property
    Public ReadOnly Property D3D11Device As Device
        Get
            Return _D3D11Device
        End Get
    End Property
    Private _LastError As EngineResult = EngineResult.OK
    Public ReadOnly Property LastError As EngineResult
        Get
            Return _LastError
        End Get
    End Property

    ''' <summary>
    ''' Both tables use the default case-sensitive string comparer, so "Wood" and "wood" are
    ''' separate entries. A diffuse map and a normal map are paired in Apply only by sharing the
    ''' same key.
    ''' </summary>
    Private _DicDiffuseMap As Dictionary(Of String, ShaderResourceView)
    Private _DicNormalMap As Dictionary(Of String, ShaderResourceView)
#End Region
End Class
