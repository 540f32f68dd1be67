' Left-handed perspective camera that orbits a target on the ground plane using spherical
' coordinates: a rotation angle around the vertical axis, an elevation angle above the plane and a
' radius. Each setter clamps or wraps its value and calls UpdateView. UpdateView recomputes the
' eye from those three values, builds the view with world up, and reads Right and Direction back
' from the view matrix. Walk and Strafe move the target across the XZ plane and the eye follows,
' while Elevate, Rotate and Zoom change the angles or radius. SetFov fixes the field of view and
' clip range once, from the constructor.
Imports SlimDX

Public Class DomeCamera
    Private Const MIN_ELEVATION As Single = 0.0F
    'Has to be lower than PI / 2 (1.5707963)
    Private Const MAX_ELEVATION As Single = 1.5657964F

    Private _ClientWidth As Integer
    Private _ClientHeight As Integer
    Private _Aspect As Single
    Private _FovY As Single
    Private _NearZ As Single
    Private _FarZ As Single
    Private _NearHeight As Single
    Private _FarHeight As Single
    Private _CamPosition As Vector3
    Private _CamTarget As Vector3
    Private _CamDirection As Vector3
    Private _CamUp As Vector3
    Private _CamRight As Vector3
    Private _CamRotation As Single
    Private _CamElevation As Single
    Private _Radius As Single
    Private _View As Matrix
    Private _Projection As Matrix
    Private _ViewProjection As Matrix

    Public Sub New(clientWidth As Integer, clientHeight As Integer, Optional zNear As Single = 1.0F, Optional zFar As Single = 1000.0F)
        _ClientWidth = clientWidth
        _ClientHeight = clientHeight
        _CamPosition = New Vector3()
        _CamTarget = New Vector3()
        _CamDirection = New Vector3(0.0F, 0.0F, 1.0F)
        _CamUp = New Vector3(0.0F, 1.0F, 0.0F)
        _CamRight = New Vector3(1.0F, 0.0F, 0.0F)
        _CamRotation = 0.0F
        ' Elevation 0.5 rad and radius 5 put the eye about 2.40 above the target and 4.39 out
        ' along +Z.
        _CamElevation = 0.5F
        _Radius = 5.0F
        ' Runs last, so UpdateView overwrites the placeholder direction and axes above with values
        ' derived from the angles.
        SetFov(0.7853982F, zNear, zFar)
    End Sub

    Public Property Target As Vector3
        Get
            Return _CamTarget
        End Get
        Set(value As Vector3)
            ' Only X and Z of the value are kept, so the orbit center always stays on the ground
            ' plane.
            _CamTarget = New Vector3(value.X, 0.0F, value.Z)
            UpdateView()
        End Set
    End Property

    Public Property ElevationAngle As Single
        Get
            Return _CamElevation
        End Get
        Set(value As Single)
            ' The clamp keeps the eye between level with the target and just short of straight
            ' overhead.
            If value < MIN_ELEVATION Then
                value = MIN_ELEVATION
            ElseIf value > MAX_ELEVATION Then
                value = MAX_ELEVATION
            End If
            _CamElevation = value
            UpdateView()
        End Set
    End Property

    Public Property RotationAngle As Single
        Get
            Return _CamRotation
        End Get
        Set(value As Single)
            ' VB Mod keeps the sign of the dividend, so 7 becomes about 0.717 while -1 stays -1.
            ' The sine and cosine in UpdateView treat both forms the same.
            _CamRotation = value Mod CSng(2.0 * Math.PI)
            UpdateView()
        End Set
    End Property

    Public Property ZoomValue As Single
        Get
            Return _Radius
        End Get
        Set(value As Single)
            ' The radius stays at least 0.1 beyond the near plane, so the target is not clipped,
            ' and at most the far distance. With the default near of 1 the minimum is 1.1.
            If value < _NearZ + 0.1 Then
                value = _NearZ + 0.1F
            ElseIf value > _FarZ Then
                value = _FarZ
            End If
            _Radius = value
            UpdateView()
        End Set
    End Property

    Public ReadOnly Property Position As Vector3
        Get
            Return _CamPosition
        End Get
    End Property

    Public ReadOnly Property Direction As Vector3
        Get
            Return _CamDirection
        End Get
    End Property

    Public ReadOnly Property Up As Vector3
        Get
            Return _CamUp
        End Get
    End Property

    Public ReadOnly Property Right As Vector3
        Get
            Return _CamRight
        End Get
    End Property

    Public ReadOnly Property Aspect As Single
        Get
            Return _Aspect
        End Get
    End Property

    Public ReadOnly Property FovY As Single
        Get
            Return _FovY
        End Get
    End Property

    Public ReadOnly Property FovX As Single
        Get
            Return (2.0F * CSng(Math.Atan(NearWidth * 0.5F / _NearZ)))
        End Get
    End Property

    Public ReadOnly Property NearZ As Single
        Get
            Return _NearZ
        End Get
    End Property

    Public ReadOnly Property FarZ As Single
        Get
            Return _FarZ
        End Get
    End Property

    Public ReadOnly Property NearHeight As Single
        Get
            Return _NearHeight
        End Get
    End Property

    Public ReadOnly Property NearWidth As Single
        Get
            Return _NearHeight * _Aspect
        End Get
    End Property

    Public ReadOnly Property FarHeight As Single
        Get
            Return _FarHeight
        End Get
    End Property

    Public ReadOnly Property FarWidth As Single
        Get
            Return _FarHeight * _Aspect
        End Get
    End Property

    Public ReadOnly Property View As Matrix
        Get
            Return _View
        End Get
    End Property

    Public ReadOnly Property Projection As Matrix
        Get
            Return _Projection
        End Get
    End Property

    Public ReadOnly Property ViewProjection As Matrix
        Get
            Return _ViewProjection
        End Get
    End Property

    Public Sub OnResize(viewport As SlimDX.Direct3D11.Viewport)
        _ClientWidth = CInt(viewport.Width)
        _ClientHeight = CInt(viewport.Height)

        UpdateProjection()
    End Sub

    Public Sub OnResize(clientWidth As Integer, clientHeight As Integer)
        _ClientWidth = clientWidth
        _ClientHeight = clientHeight

        UpdateProjection()
    End Sub

    Public Sub Strafe(delta As Single)
        ' Annahme: Kugeldrehung um 360 Grad. Daher seitliche Bewegung nur einmal im Quadranten korrekt
        ' -> vereinfachen und direkte Bewegung innerhalb der XZ-Ebene durchführen 
        Dim diff As Vector3 = (Vector3.Normalize(New Vector3(_CamRight.X, 0.0F, _CamRight.Z)) * delta)
        ' The right vector is flattened onto XZ and normalized, so delta is a step in world units
        ' with no change in height. Moving the target drags the eye along.
        Target = _CamTarget + diff
    End Sub

    Public Sub Walk(delta As Single)
        'Cartesian vs. spherical coordinates
        Dim diff As Vector3 = (Vector3.Normalize(New Vector3(_CamDirection.X, 0.0F, _CamDirection.Z)) * delta)
        Target = _CamTarget + diff
    End Sub

    Public Sub Elevate(delta As Single)
        ' This and the next two helpers go through the properties, so clamping, wrapping and the
        ' view rebuild always apply.
        ElevationAngle = _CamElevation + delta
    End Sub

    Public Sub Rotate(delta As Single)
        RotationAngle = _CamRotation + delta
    End Sub

    Public Sub Zoom(delta As Single)
        ZoomValue = _Radius + delta
    End Sub

    Private Sub SetFov(fov As Single, Optional zNear As Single = 1.0F, Optional zFar As Single = 100.0F)
        ' Field of view and clip planes are stored before UpdateProjection reads them. The plane
        ' heights follow afterwards; near 1 at π/4 gives about 0.828.
        _FovY = fov
        _NearZ = zNear
        _FarZ = zFar
        UpdateProjection()

        Dim viewPlaneHeightEquation As Single = 2 * CSng(Math.Tan(_FovY / 2.0F))
        _NearHeight = _NearZ * viewPlaneHeightEquation
        _FarHeight = _FarZ * viewPlaneHeightEquation
    End Sub

    Private Sub UpdateProjection()
        ' Width over height, for example 1280 by 720 gives about 1.778.
        _Aspect = CSng(_ClientWidth) / CSng(_ClientHeight)
        _Projection = Matrix.PerspectiveFovLH(_FovY, _Aspect, _NearZ, _FarZ)
        UpdateView()
    End Sub

    Private Sub UpdateView()
        ' Sphärische Koordinaten: Kugel- bzw. Domedrehung um den Target-Punkt als Zentrum. Die Kameraposition ist durch die beiden Winkel (Rotation und Evaluation) und den Radius vorgegeben 
        ' Berechnung des Radius durch Pytagoras
        Dim yOffset As Single = (_Radius * CSng(Math.Sin(_CamElevation)))
        ' Radius 5 at elevation 0.5 splits into about 2.40 of height and 4.39 of horizontal
        ' distance.
        Dim xzOffset As Single = (_Radius * CSng(Math.Cos(_CamElevation)))
        ' Rotation 0 places the eye along +Z from the target, and π/2 places it along +X.
        _CamPosition = New Vector3(_CamTarget.X + (xzOffset * CSng(Math.Sin(_CamRotation))), _CamTarget.Y + yOffset, _CamTarget.Z + (xzOffset * CSng(Math.Cos(_CamRotation))))
        ' World up is used here rather than a stored up vector, which is why elevation must stay
        ' below π/2.
        _View = Matrix.LookAtLH(_CamPosition, _CamTarget, Vector3.UnitY)

        ' LookAtLH stores the camera's right axis in the first column and its forward axis in the
        ' third, so Right and Direction are read from there. Up keeps its initial world-Y value.
        _CamRight = New Vector3(_View.M11, _View.M21, _View.M31)
        _CamRight.Normalize()

        _CamDirection = New Vector3(_View.M13, _View.M23, _View.M33)
        _CamDirection.Normalize()

        ' View is applied first, then projection.
        _ViewProjection = _View * _Projection
    End Sub
End Class
