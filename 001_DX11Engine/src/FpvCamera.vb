' First-person, left-handed perspective camera. The eye sits at a free position, yaw and pitch
' turn its axes, and the target is always one unit ahead along the view direction. Setters clamp
' or wrap their input and call UpdateView, which rebuilds the axes from pitch and then yaw,
' recomputes the target and multiplies view by projection. Zoom widens or narrows the vertical
' field of view through SetFov instead of moving the eye. Walk and Strafe move along the
' ground-projected axes, Lift changes height, and GetRay turns a client pixel into a world-space
' picking ray.
Imports SlimDX

Public Class FpvCamera
    Private _ClientWidth As Integer
    Private _ClientHeight As Integer
    Private _Aspect As Single
    Private _FovY As Single
    Private _NearZ As Single
    Private _FarZ As Single
    Private _NearHeight As Single
    Private _FarHeight As Single
    Private _CamPosition As Vector3
    Private _CamElevation As Single
    Private _CamTarget As Vector3
    Private _CamDirection As Vector3
    Private _CamUp As Vector3
    Private _CamRight As Vector3
    Private _CamPitch As Single
    Private _CamYaw As Single
    Private _CamZoom As Single
    Private _View As Matrix
    Private _Projection As Matrix
    Private _ViewProjection As Matrix

    Public Sub New(clientWidth As Integer, clientHeight As Integer, Optional zNear As Single = 1.0F, Optional zFar As Single = 1000.0F)
        _ClientWidth = clientWidth
        _ClientHeight = clientHeight
        _CamDirection = Vector3.UnitZ
        _CamUp = Vector3.UnitY
        _CamRight = Vector3.UnitX
        _CamElevation = 1.0F
        ' Starts at height 1 above the origin, looking along +Z.
        _CamPosition = New Vector3(0.0F, _CamElevation, 0.0F)
        _CamYaw = 0.0F
        _CamPitch = 0.0F
        _CamZoom = 0.0F
        ' Runs last, so its UpdateProjection and UpdateView derive the target and axes from the
        ' values above.
        SetFov(0.7853982F, zNear, zFar)
    End Sub

    Public Property Position As Vector3
        Get
            Return _CamPosition
        End Get
        Set(value As Vector3)
            ' Any position is accepted, including its Y. The Y can then differ from Elevation
            ' until the next Elevation or Lift call resets the height.
            _CamPosition = value
            UpdateView()
        End Set
    End Property

    Public Property Elevation As Single
        Get
            Return _CamElevation
        End Get
        Set(value As Single)
            ' Height is clamped to 0 through 10 and written into the position's Y, keeping X and
            ' Z.
            If value < 0.0F Then
                value = 0.0F
            ElseIf value > 10.0F Then
                value = 10.0F
            End If
            _CamElevation = value
            'Set New Position
            _CamPosition = New Vector3(_CamPosition.X, _CamElevation, _CamPosition.Z)
            UpdateView()
        End Set
    End Property

    Public Property PitchAngle As Single
        Get
            Return _CamPitch
        End Get
        Set(value As Single)
            Dim max As Single = Math.PI / 3.0F
            ' Pitch is clamped to ±π/3 (±60°), so 2 becomes about 1.047. This keeps cos(pitch) at
            ' 0.5 or more, so Walk's flattened direction never vanishes.
            _CamPitch = Math.Max(-max, Math.Min(value, max))
            UpdateView()
        End Set
    End Property

    Public Property YawAngle As Single
        Get
            Return _CamYaw
        End Get
        Set(value As Single)
            ' Mod keeps the sign, so yaw stays within (-2π, 2π). For example, 7 becomes about
            ' 0.717.
            _CamYaw = value Mod CSng(2.0 * Math.PI)
            UpdateView()
        End Set
    End Property

    Public Property ZoomValue As Single
        Get
            Return _CamZoom
        End Get
        Set(value As Single)
            ' The lower bound -9.9 keeps the field of view positive, since at -10 the formula
            ' below would give zero.
            If value < -9.9F Then
                value = -9.9F
            ElseIf value > 10.0F Then
                value = 10.0F
            End If
            _CamZoom = value
            ' FOV is π/4 plus π/40 per zoom step. Zoom 2 gives about 0.942 rad (54°), zoom 10
            ' gives π/2, and -9.9 gives about 0.0079 rad.
            Dim fov As Single = 0.7853982F + (0.07853982F * value)
            SetFov(fov, _NearZ, _FarZ)
        End Set
    End Property

    Public ReadOnly Property Target As Vector3
        Get
            Return _CamTarget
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

    Public Function GetRay(posX As Integer, posY As Integer) As Ray
        ' Left-handed perspective, as Camera.GetRay: pixel to view-space slope at depth 1, then
        ' the inverse view moves it to the eye.
        Dim ndcX As Single = (2.0F * posX / _ClientWidth - 1.0F) / _Projection.M11
        Dim ndcY As Single = (-2.0F * posY / _ClientHeight + 1.0F) / _Projection.M22
        Dim viewInverse As Matrix = Matrix.Invert(_View)
        ' Transforming the camera-space origin by the inverse view yields the eye position. The
        ' direction is only rotated.
        Dim resultRay As Ray = New Ray(Vector3.TransformCoordinate(Vector3.Zero, viewInverse), Vector3.TransformNormal(New Vector3(ndcX, ndcY, 1.0F), viewInverse))
        ' Normalized, so the direction has unit length wherever the pixel lies.
        resultRay.Direction.Normalize()
        Return resultRay
    End Function

    Public Sub Lift(delta As Single)
        ' Goes through Elevation so the 0 through 10 clamp applies.
        Elevation = _CamElevation + delta
    End Sub

    Public Sub Strafe(delta As Single)
        'Cartesian vs. spherical coordinates
        'Annahme: Unterschied zwischen _CamPosition und ViewDirection cachen und neu erzeugen vermeiden. 
        'Aber: wäre nach Richtungsänderung nicht mehr korrekt
        Dim diff As Vector3 = Vector3.Normalize(New Vector3(_CamRight.X, 0.0F, _CamRight.Z)) * delta
        ' Right carries only yaw, so flattening leaves it horizontal. Each call moves delta world
        ' units sideways without changing height.
        Position = _CamPosition + diff
    End Sub

    Public Sub Walk(delta As Single)
        'Cartesian vs. spherical coordinates
        'Annahme: Unterschied zwischen _CamPosition und ViewDirection cachen und neu erzeugen vermeiden. 
        'Aber: wäre nach Richtungsänderung nicht mehr korrekt
        Dim diff As Vector3 = Vector3.Normalize(New Vector3(_CamDirection.X, 0.0F, _CamDirection.Z)) * delta
        ' Flattening drops the pitch, so looking down and walking forward still moves
        ' horizontally. The horizontal length is cos(pitch) before normalizing.
        Position = _CamPosition + diff
    End Sub

    Public Sub Pitch(delta As Single)
        ' This and the next two helpers use the properties, so each gets its clamp or wrap and a
        ' view rebuild.
        PitchAngle = _CamPitch + delta
    End Sub

    Public Sub Yaw(delta As Single)
        YawAngle = _CamYaw + delta
    End Sub

    Public Sub Zoom(delta As Single)
        ZoomValue = _CamZoom + delta
    End Sub

    Private Sub SetFov(fov As Single, zNear As Single, zFar As Single)
        ' Values are stored before UpdateProjection uses them. The plane heights are computed
        ' afterwards from the new FOV.
        _FovY = fov
        _NearZ = zNear
        _FarZ = zFar
        UpdateProjection()

        Dim viewPlaneHeightEquation As Single = 2 * CSng(Math.Tan(_FovY / 2.0F))
        _NearHeight = _NearZ * viewPlaneHeightEquation
        _FarHeight = _FarZ * viewPlaneHeightEquation
    End Sub

    Private Sub UpdateProjection()
        ' Only a left-handed projection is built. Aspect is width over height.
        _Aspect = CSng(_ClientWidth) / CSng(_ClientHeight)
        _Projection = Matrix.PerspectiveFovLH(_FovY, _Aspect, _NearZ, _FarZ)
        UpdateView()
    End Sub

    Private Sub UpdateView()
        Dim zAxis As Vector3 = Vector3.UnitZ
        Dim yAxis As Vector3 = Vector3.UnitY
        Dim xAxis As Vector3 = Vector3.UnitX
        ' Pitch is applied first, about world X. Positive pitch turns forward (0, 0, 1) into (0,
        ' -sin, cos), looking down; π/6 gives (0, -0.5, 0.866).
        Dim rotX As Matrix = Matrix.RotationX(_CamPitch)

        yAxis = Vector3.TransformNormal(yAxis, rotX)
        zAxis = Vector3.TransformNormal(zAxis, rotX)

        ' Yaw then turns all three axes about world Y. X is not pitched because a rotation about X
        ' leaves it unchanged. Applying yaw after pitch keeps right horizontal, so the camera
        ' never rolls.
        Dim rotY As Matrix = Matrix.RotationY(_CamYaw)

        'Now rotate the rotated axis(vectors) about the Y. 
        xAxis = Vector3.TransformNormal(xAxis, rotY)
        yAxis = Vector3.TransformNormal(yAxis, rotY)
        zAxis = Vector3.TransformNormal(zAxis, rotY)

        _CamRight = Vector3.Normalize(xAxis)
        _CamUp = Vector3.Normalize(yAxis)
        _CamDirection = Vector3.Normalize(zAxis)
        ' The target is one unit ahead of the eye; LookAtLH needs only its direction from the eye.
        _CamTarget = _CamPosition + _CamDirection

        ' Annahme: _CamTarget ungleich Camera Direction: Wenn Kamera auf einem Subjekt fokussiert werden muss, kann CamDirection nicht
        ' nur aus Kamera- und Targetposition ermittelt werden, sondern muss aus einer speziell dafür angelegeten Direction Vector ermittelt werden. 
        ' CameraDirection stellt daher die Look-At-Vector dar und ist im Ray-Picking(-> Pick()) und im Move f.ür die Kamerabewegung zu verwenden. 
        _View = Matrix.LookAtLH(_CamPosition, _CamTarget, _CamUp)
        ' View is applied first, then projection.
        _ViewProjection = _View * _Projection
    End Sub
End Class
