' Orbit camera for SlimDX Direct3D 11 rendering that places the eye on a sphere around a target
' point and keeps view, projection and their product in step. Yaw, pitch and roll, stored in
' radians, rotate the forward axis in UpdateRotation, which caches the result in _RotatedPos.
' UpdateZoom, panning and Target changes reuse that cache to move the eye without recomputing the
' rotation. UpdateProjection builds a perspective or orthographic, left- or right-handed matrix
' from the client size, and each state change ends in UpdateView, so ViewProjection follows it.
' SyncOutput hands the angles to CameraChild.Sync, and GetRay turns a client pixel into a
' world-space picking ray.
Imports SlimDX
Imports SlimDX.Direct3D11
Imports System.Drawing

Public Class Camera
    Private _ClientWidth As Integer
    Private _ClientHeight As Integer
    Private _NearZ As Single
    Private _FarZ As Single
    ''' <summary>
    ''' Half the near-to-far span, (100 - 0.1) / 2 = 49.95 with the defaults. Ortho mode uses it as
    ''' the fixed distance from the target to the eye.
    ''' </summary>
    Private _CenterZ As Single
    Private _Aspect As Single
    Private _FovY As Single
    Private _NearHeight As Single
    Private _FarHeight As Single
    Private _ProjRightHanded As Boolean = False
    Private _ProjOrtho As Boolean = False

    Private _Projection As Matrix
    Private _View As Matrix
    Private _ViewProjection As Matrix

    Private _CamPosition As Vector3
    Private _CamTarget As Vector3

    Private _CamDirection As Vector3
    Private _CamUp As Vector3
    Private _CamRight As Vector3

    ''' <summary>
    ''' Distance from the target to the eye in perspective mode, and the visible height in world
    ''' units in ortho mode. It starts at 5.
    ''' </summary>
    Private _Zoom As Single
    Private _Yaw As Single
    Private _Pitch As Single
    Private _Roll As Single

    ''' <summary>
    ''' Unit offset from the target to the eye, written only by UpdateRotation. Rotation keeps the
    ''' forward axis at unit length, so zoom and pan can simply rescale this offset.
    ''' </summary>
    Private _RotatedPos As Vector4
    Private _GlobalUp As Vector3
    Private _GlobalForward As Vector3

    Public Sub New(ClientWidth As Integer, ClientHeight As Integer, Optional zNear As Single = 0.1F, Optional zFar As Single = 100.0F)
        _ClientWidth = ClientWidth
        _ClientHeight = ClientHeight
        _NearZ = zNear
        _FarZ = zFar
        _CenterZ = (_FarZ - zNear) / 2.0F
        _GlobalUp = New Vector3(0.0F, 1.0F, 0.0F)
        _GlobalForward = New Vector3(0.0F, 0.0F, 1.0F)
        _Zoom = 5

        ' UpdateRotation runs first so the eye, up and target exist. UpdateProjection then builds
        ' the real projection and rebuilds View and ViewProjection, replacing the product that was
        ' taken against the still-empty projection.
        UpdateRotation()
        UpdateProjection()
    End Sub

    Public Property RightHanded As Boolean
        Get
            Return _ProjRightHanded
        End Get
        Set(value As Boolean)
            _ProjRightHanded = value
            UpdateProjection()
        End Set
    End Property

    Public Property Ortho As Boolean
        Get
            Return _ProjOrtho
        End Get
        Set(value As Boolean)
            ' The projection is rebuilt first. The rotation then puts the eye at the new mode's
            ' distance (_Zoom or _CenterZ) and refreshes the view.
            _ProjOrtho = value
            UpdateProjection()
            UpdateRotation()
        End Set
    End Property

    Public Property ZoomValue As Single
        Get
            Return _Zoom
        End Get
        Set(value As Single)
            ' Values of zero or below become 0.1. Values up to the far distance pass unchanged, and
            ' larger values are capped at _FarZ.
            If value <= 0 Then
                value = 0.1F
            ElseIf value > _FarZ Then
                value = _FarZ
            End If
            _Zoom = value
            ' Rescales the cached rotated offset, so the orbit angles stay put. In ortho mode this
            ' resizes the projection instead of moving the eye.
            UpdateZoom()
        End Set
    End Property

    Public Property Target As Vector3
        Get
            Return _CamTarget
        End Get
        Set(value As Vector3)
            ' The eye shifts with the target through UpdateZoom. Direction, Up and Right stay
            ' valid because they depend only on the rotation, not on where the target is.
            _CamTarget = value
            UpdateZoom()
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
            ' Equals 2·atan(aspect·tan(FovY/2)). At aspect 16/9 with FovY = π/4 this is
            ' 2·atan(0.736), about 1.27 rad or 72.7°.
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

    Public ReadOnly Property SyncOutput As Vector3
        Get
            ' Angles are in radians, packed as X = yaw, Y = pitch and Z = roll, which is the
            ' layout CameraChild.Sync reads back.
            Dim yawPitchRoll As New Vector3(_Yaw, _Pitch, _Roll)
            Return yawPitchRoll
        End Get
    End Property

    Public Sub OnResize(viewport As Viewport)
        ' Viewport sizes are Single and are rounded by CInt. A zero height leaves the previous
        ' projection in place (see UpdateProjection).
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
        Dim resultRay As Ray

        If _ProjOrtho = False Then
            ' Maps the pixel to normalized device coordinates, with x running from -1 at the left
            ' edge to 1 at the right and y flipped so the top row is 1. Dividing by the
            ' projection's x and y scale then gives the view-space slope at depth 1. On an
            ' 800-pixel-wide client, pixel 400 gives 0, the center ray.
            Dim ndcX As Single = (2.0F * posX / _ClientWidth - 1.0F) / _Projection.M11
            Dim ndcY As Single = (-2.0F * posY / _ClientHeight + 1.0F) / _Projection.M22

            Dim rayCam As Ray
            If _ProjRightHanded = True Then
                ' Right-handed views look down negative Z, so the camera-space ray points to z =
                ' -1 there and to z = +1 for left-handed views.
                rayCam = New Ray(Vector3.Zero, New Vector3(ndcX, ndcY, -1.0F))
            Else
                rayCam = New Ray(Vector3.Zero, New Vector3(ndcX, ndcY, 1.0F))
            End If

            ' The inverse view carries the camera-space origin to the eye's world position and
            ' rotates the direction without translating it.
            Dim viewInverse As Matrix = Matrix.Invert(_View)
            resultRay = New Ray(Vector3.TransformCoordinate(rayCam.Position, viewInverse), Vector3.TransformNormal(rayCam.Direction, viewInverse))
        Else
            ' gemäß der Definition einer parallelen Projektionsmatrix (keine Perspektivdivision) entspricht der 
            ' Camera-Space-Ray dem Model-Space-Ray, so dass direkt im World- bzw. Model-Space ein Ray unprojiziert 
            ' werden kann 
            Dim vectorNear As Vector3 = Vector3.Unproject(New Vector3(posX, posY, 0.0F), 0.0F, 0.0F, _ClientWidth, _ClientHeight, 0.0F, 1.0F, _ViewProjection)
            Dim vectorFar As Vector3 = Vector3.Unproject(New Vector3(posX, posY, 1.0F), 0.0F, 0.0F, _ClientWidth, _ClientHeight, 0.0F, 1.0F, _ViewProjection)
            ' The near and far world points of one pixel differ by the ray direction. In ortho
            ' this direction is the same for every pixel, while the origin moves with the pixel.
            vectorFar = Vector3.Subtract(vectorFar, vectorNear)
            resultRay = New Ray(vectorNear, vectorFar)
        End If

        ' Both branches normalize, so the direction has unit length whatever the pixel's offset
        ' from the center.
        resultRay.Direction.Normalize()
        Return resultRay
    End Function


    Public Sub SetAbsolute(yaw As Single, pitch As Single, roll As Single)
        ' Input angles are degrees and are converted to radians. The target is reset to the
        ' origin, so any earlier panning is discarded.
        _Yaw = GetRadiant(yaw)
        _Pitch = GetRadiant(pitch)
        _Roll = GetRadiant(roll)

        _CamTarget = New Vector3(0.0F, 0.0F, 0.0F)
        UpdateRotation()
    End Sub

    Public Sub RotateByMouseMove(positionDelta As Point, speed As Single)
        ' Each pixel of mouse travel counts as one degree times speed. Moving right lowers yaw and
        ' moving down raises pitch. At speed 0.5, a 10-pixel move to the right subtracts 5° (about
        ' 0.0873 rad) from yaw.
        _Yaw -= GetRadiant(positionDelta.X) * speed
        _Pitch += GetRadiant(positionDelta.Y) * speed

        ' Roll decays toward zero by 0.001 per call. A positive roll is set to zero once it falls
        ' below 0.02, so 0.05 reaches zero after about thirty moves.
        If _Roll > 0.0F Then
            _Roll -= 0.001
            If _Roll < 0.02 Then
                _Roll = 0.0F
            End If
        ElseIf _Roll < 0.0F Then
            _Roll += 0.001
        End If

        UpdateRotation()
    End Sub

    Public Sub PanByMouseMove(startPos As Point, endPos As Point, startTarget As Vector3, startProjection As Matrix)
        ' Both pixels are unprojected at depth 0 through the matrix passed as startProjection, so
        ' the drag is measured against the state given for its start. Only the X and Y of the
        ' world-space difference feed the pan.
        Dim vectorStart As Vector3 = Vector3.Unproject(New Vector3(startPos.X, startPos.Y, 0.0F), 0.0F, 0.0F, _ClientWidth, _ClientHeight, 0.0F, 1.0F, startProjection)
        Dim vectorEnd As Vector3 = Vector3.Unproject(New Vector3(endPos.X, endPos.Y, 0.0F), 0.0F, 0.0F, _ClientWidth, _ClientHeight, 0.0F, 1.0F, startProjection)
        Dim textPosPixel As Vector3 = vectorEnd - vectorStart
        Dim panDelta As Vector3

        ' The eye is rebuilt from the cached rotated offset, so panning never changes the orbit
        ' angles.
        _CamPosition.X = _RotatedPos.X
        _CamPosition.Y = _RotatedPos.Y
        _CamPosition.Z = _RotatedPos.Z

        If _ProjOrtho = False Then
            ' Scales the near-plane shift out to the target's distance by similar triangles. With
            ' near 0.1 and zoom 5 the factor is 50.
            Dim scale As Single = _Zoom * (1.0F / _NearZ)
            If _ProjRightHanded = True Then
                ' Screen Y grows downward, hence the negated Y. The X sign flips with handedness
                ' because _CamRight points the opposite screen way under a right-handed view.
                panDelta = (_CamUp * (-textPosPixel.Y * scale)) + (_CamRight * (textPosPixel.X * scale))
            Else
                panDelta = (_CamUp * (-textPosPixel.Y * scale)) + (_CamRight * (-textPosPixel.X * scale))
            End If

            _CamPosition *= _Zoom
        Else
            If _ProjRightHanded = True Then
                panDelta = (_CamUp * -textPosPixel.Y) + (_CamRight * textPosPixel.X)
            Else
                panDelta = (_CamUp * -textPosPixel.Y) + (_CamRight * -textPosPixel.X)
            End If

            _CamPosition *= _CenterZ
        End If

        ' The pan is added to startTarget rather than the current target, so repeated calls during
        ' one drag replace the offset instead of piling it up.
        _CamTarget = Vector3.Add(startTarget, panDelta)
        _CamPosition = Vector3.Add(_CamPosition, _CamTarget)
        ' Only the view is rebuilt; up and right stay as the last rotation left them.
        UpdateView()
    End Sub

    Public Sub ZoomByMouseWheel(wheelDelta As Single, speed As Single)
        ' Goes through ZoomValue so its clamp applies. Zoom 5, wheel delta 120 and speed 0.01 give
        ' 6.2.
        ZoomValue = _Zoom + (wheelDelta * speed)
    End Sub

    Public Sub PanUpDown(delta As Single)
        Dim diff As Vector3 = _CamUp * delta
        ' Uses the Target property so the eye follows the target.
        Target = _CamTarget + diff
    End Sub

    Public Sub PanLeftRight(delta As Single)
        Dim diff As Vector3 = _CamRight * delta
        ' _CamRight is Cross(up, direction), which is screen right for a left-handed view but
        ' screen left for a right-handed one, hence the subtraction.
        If _ProjRightHanded = True Then
            Target = _CamTarget - diff
        Else
            Target = _CamTarget + diff
        End If
    End Sub

    Public Sub ZoomInOut(delta As Single)
        ' Same clamp as the property. A negative delta brings the eye closer in perspective mode
        ' and shrinks the visible area in ortho mode.
        ZoomValue = _Zoom + delta
    End Sub

    Private Sub UpdateProjection()
        ' A zero or negative height would divide by zero in the aspect. The old matrix is
        ' therefore kept and only the view is refreshed; aspect, FOV and plane heights also keep
        ' their previous values.
        If _ClientHeight <= 0 Then
            UpdateView()
            Return
        End If
        _Aspect = CSng(_ClientWidth) / CSng(_ClientHeight)
        ' π/4, a 45° vertical field of view.
        _FovY = 0.7853982F

        If _ProjOrtho = False Then
            If _ProjRightHanded = True Then
                _Projection = Matrix.PerspectiveFovRH(_FovY, _Aspect, _NearZ, _FarZ)
            Else
                _Projection = Matrix.PerspectiveFovLH(_FovY, _Aspect, _NearZ, _FarZ)
            End If
        Else
            ' In ortho mode the zoom value is the visible height in world units. Zoom 5 at aspect
            ' 1.5 shows an area 7.5 wide and 5 high.
            Dim scale As Single = _Zoom
            If _ProjRightHanded = True Then
                _Projection = Matrix.OrthoRH(scale * _Aspect, scale, _NearZ, _FarZ)
            Else
                _Projection = Matrix.OrthoLH(scale * _Aspect, scale, _NearZ, _FarZ)
            End If
        End If

        UpdateView()

        ' Plane height is 2·tan(FovY/2) times the distance. Near 0.1 gives about 0.0828, and far
        ' 100 gives about 82.8.
        Dim viewPlaneHeightEquation As Single = 2 * CSng(Math.Tan(_FovY / 2.0F))
        _NearHeight = _NearZ * viewPlaneHeightEquation
        _FarHeight = _FarZ * viewPlaneHeightEquation
    End Sub

    Private Sub UpdateRotation()
        ' Yaw turns about Y, pitch about X and roll about Z. With all three at zero the eye sits
        ' at target + (0, 0, zoom) and looks toward -Z.
        Dim rotation As Matrix = Matrix.RotationYawPitchRoll(_Yaw, _Pitch, _Roll)

        _RotatedPos = Vector3.Transform(_GlobalForward, rotation)
        _CamPosition.X = _RotatedPos.X
        _CamPosition.Y = _RotatedPos.Y
        _CamPosition.Z = _RotatedPos.Z

        ' Perspective keeps the eye at the zoom distance. Ortho places it at _CenterZ, so the
        ' target lies near the middle of the depth range.
        If _ProjOrtho = False Then
            _CamPosition *= _Zoom
        Else
            _CamPosition *= _CenterZ
        End If

        _CamPosition = Vector3.Add(_CamPosition, _CamTarget)

        ' Up is the rotated world up, so roll tilts it. Right comes from Cross(up, direction).
        Dim rotatedUp As Vector4 = Vector3.Transform(_GlobalUp, rotation)
        _CamUp.X = rotatedUp.X
        _CamUp.Y = rotatedUp.Y
        _CamUp.Z = rotatedUp.Z

        _CamDirection = Vector3.Subtract(_CamTarget, _CamPosition)
        _CamDirection.Normalize()

        _CamRight = Vector3.Cross(_CamUp, _CamDirection)
        _CamRight.Normalize()

        UpdateView()
    End Sub

    Private Sub UpdateZoom()
        ' Starts again from the cached unit offset, so this only rescales the distance and re-adds
        ' the target, without recomputing the rotation.
        _CamPosition.X = _RotatedPos.X
        _CamPosition.Y = _RotatedPos.Y
        _CamPosition.Z = _RotatedPos.Z

        If _ProjOrtho = False Then
            'Focus Plan scaling
            _CamPosition *= _Zoom
            _CamPosition += _CamTarget

            UpdateView()
        Else
            ' Ortho keeps the eye at _CenterZ. The zoom takes effect through the projection's
            ' extent, and UpdateProjection rebuilds the view as well.
            _CamPosition *= _CenterZ
            _CamPosition += _CamTarget
            'Update Ortho View
            UpdateProjection()
        End If
    End Sub

    Private Sub UpdateView()
        ' Both branches form View * Projection in SlimDX's row-vector order, so the view is
        ' applied first. They differ only in the handedness of LookAt.
        If _ProjRightHanded = True Then
            _View = Matrix.LookAtRH(_CamPosition, _CamTarget, _CamUp)
            _ViewProjection = _View * _Projection
        Else
            _View = Matrix.LookAtLH(_CamPosition, _CamTarget, _CamUp)
            _ViewProjection = _View * _Projection
        End If
    End Sub

    Private Function GetRadiant(degree As Single) As Single
        ' Converts degrees to radians: 180 gives π and 90 gives π/2.
        Return CSng(degree / 180.0F * Math.PI)
    End Function

End Class
