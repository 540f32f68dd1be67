' Orbits a camera around a target point and keeps View, Projection and ViewProjection up to date.
' The eye sits at Target plus a rotated +Z unit offset (cached in _RotatedPos), scaled by
' ZoomValue in perspective or by the fixed _CenterZ in ortho. UpdateRotation, UpdateZoom and
' UpdateProjection each rebuild part of that chain, and each ends by calling UpdateView. Mouse
' rotation needs RotateByMouseStart, then any number of RotateByMouseDrag calls, then
' RotateByMouseEnd to commit the drag into _LastRotationQuaternion. The current orientation is
' exposed through SyncOutput so other cameras can follow it.
Imports SlimDX
Imports SlimDX.Direct3D11


Public Class TrackballCamera
    'Trackball variables
    Private _BallRadius As Single
    ''' <summary>
    ''' Derived from BallRadius by its setter so MapToSphere does not recompute them on every mouse
    ''' event. With the default radius of 1 they are 1, about 0.7071 and 0.5.
    ''' </summary>
    Private _BallRadiusSquared As Single
    Private _BallRadiusDivSqrt2 As Single
    Private _BallRadiusDivSqrt2Squared As Single
    ''' <summary>
    ''' Sphere points for the drag start and the latest drag position, both of unit length.
    ''' </summary>
    Private _StartVector As Vector3
    Private _EndVector As Vector3
    Private _Dragged As Boolean = False
    'Sync variables
    Public _LastRotationQuaternion As Quaternion
    ''' <summary>
    ''' _LastRotationQuaternion is the committed orientation. This field also includes the drag in
    ''' progress, and it matches the committed one again after RotateByMouseEnd or any Set or
    ''' Restore call.
    ''' </summary>
    Public _CurrentRotationQuaternion As Quaternion
    ''' <summary>
    ''' Unit offset from the target to the eye for the current rotation. It is kept so that zoom and
    ''' pan can move the eye without rebuilding the rotation matrix.
    ''' </summary>
    Private _RotatedPos As Vector4
    'Projection/LookAt variables
    Private _ClientWidth As Integer
    Private _ClientHeight As Integer
    Private _ClientHalfWidth As Single
    Private _ClientHalfHeight As Single
    ''' <summary>
    ''' Converts pixels to ball units: 2 divided by the shorter client side minus one, so the
    ''' shorter side spans -1 to 1. For 800x600 this is 2 / 599 ≈ 0.003339.
    ''' </summary>
    Private _PixelScale As Single
    Private _Aspect As Single
    Private _FovY As Single 'field-of-view (radians)
    Private _NearZ As Single
    Private _FarZ As Single
    ''' <summary>
    ''' Computed as (FarZ - NearZ) / 2, which is 99.9 with the default planes, and used as the eye
    ''' distance whenever Ortho is on.
    ''' </summary>
    Private _CenterZ As Single 'Sets the default center of scale for orthoProj
    ''' <summary>
    ''' Heights of the perspective frustum at the near and far planes, refreshed by
    ''' UpdateProjection.
    ''' </summary>
    Private _NearHeight As Single
    Private _FarHeight As Single
    Private _CamPosition As Vector3
    Private _CamTarget As Vector3
    Private _CamDirection As Vector3
    Private _CamUp As Vector3
    Private _CamRight As Vector3
    Private _Zoom As Single 'Distance from orbited target. For ortho proj, defines size of view box
    Private _ProjRightHanded As Boolean = False
    Private _ProjOrtho As Boolean = False
    Private _View As Matrix
    Private _Projection As Matrix
    Private _ViewProjection As Matrix

    'Properties - Trackball
    Public Property BallRadius As Single
        Get
            Return _BallRadius
        End Get
        Set(value As Single)
            ' r / sqrt(2) is the radius where the sphere and the hyperbolic sheet used by
            ' MapToSphere meet. For r = 1, both give z ≈ 0.7071 there. Changing the radius changes
            ' only the mouse mapping, not the camera.
            _BallRadius = value
            _BallRadiusSquared = _BallRadius * _BallRadius
            _BallRadiusDivSqrt2 = _BallRadius / Math.Sqrt(2)
            _BallRadiusDivSqrt2Squared = _BallRadiusDivSqrt2 * _BallRadiusDivSqrt2
        End Set
    End Property


    'Properties - Projection/LookAt
    Public Property RightHanded As Boolean
        Get
            Return _ProjRightHanded
        End Get
        Set(value As Boolean)
            _ProjRightHanded = value
            ' Rebuilds the projection and, through UpdateProjection, the view; the eye position
            ' does not move.
            UpdateProjection()
        End Set
    End Property

    Public Property Ortho As Boolean
        Get
            Return _ProjOrtho
        End Get
        Set(value As Boolean)
            _ProjOrtho = value
            ' Switching moves the eye between the _Zoom distance and the fixed ortho _CenterZ
            ' before the projection is rebuilt.
            UpdateZoom()
            UpdateProjection()
        End Set
    End Property

    Public Property Target As Vector3
        Get
            Return _CamTarget
        End Get
        Set(value As Vector3)
            _CamTarget = value
            ' The eye moves with the target, keeping the current rotation and distance.
            UpdateZoom()
        End Set
    End Property

    ''' <summary>
    ''' Clamped to the range NearZ + 0.1 to FarZ. With the default planes, a request of 0 becomes
    ''' 0.3 and a request of 500 becomes 200.
    ''' </summary>
    Public Property ZoomValue As Single
        Get
            Return _Zoom
        End Get
        Set(value As Single)
            If (value < (_NearZ + 0.1F)) Then 'eye position equal to at 
                value = _NearZ + 0.1F
            ElseIf (value > _FarZ) Then 'Get nothing if beyond farZ
                value = _FarZ
            End If
            _Zoom = value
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
            Dim halfWidth As Single = 0.5F * NearWidth
            ' With 800x600 and the default near plane, NearWidth ≈ 0.1657 × 1.333 ≈ 0.221, and
            ' atan(0.1105 / 0.2) × 2 ≈ 1.009 radians.
            Return 2.0F * CType(Math.Atan(halfWidth / _NearZ), Single)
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

    'Properties - Sync
    Public ReadOnly Property SyncOutput As Quaternion
        Get
            Return _CurrentRotationQuaternion
        End Get
    End Property

    ''' <summary>
    ''' Both client dimensions must be greater than 1, because the aspect divides by the height and
    ''' the pixel scale divides by a size minus one. For 800x600 the half sizes are 399.5 and 299.5.
    ''' </summary>
    Public Sub New(clientWidth As Integer, clientHeight As Integer, Optional zNear As Single = 0.2F, Optional zFar As Single = 200.0F)
        _ClientWidth = clientWidth
        _ClientHeight = clientHeight
        _Aspect = _ClientWidth / _ClientHeight
        _ClientHalfWidth = (_ClientWidth - 1) * 0.5F
        _ClientHalfHeight = (_ClientHeight - 1) * 0.5F
        _FovY = 0.25F * Math.PI
        _NearZ = zNear
        _FarZ = zFar
        _CenterZ = (_FarZ - zNear) / 2.0F

        If (clientWidth > clientHeight) Then
            _PixelScale = 2.0F / (_ClientHeight - 1)
        Else
            _PixelScale = 2.0F / (_ClientWidth - 1)
        End If

        ' Goes through the setter so the derived ball fields are filled before any mouse mapping.
        BallRadius = 1.0F 'Property setter

        _StartVector = New Vector3()
        _EndVector = New Vector3()
        _LastRotationQuaternion = Quaternion.Identity
        _CurrentRotationQuaternion = Quaternion.Identity
        _CamPosition = New Vector3()
        _CamTarget = New Vector3()
        _CamDirection = New Vector3(0.0F, 0.0F, 1.0F)
        _CamUp = New Vector3(0.0F, 1.0F, 0.0F)
        _CamRight = New Vector3(1.0F, 0.0F, 0.0F)
        _Zoom = 5.0F 'Default setting for proj

        ' UpdateRotation builds the view while _Projection is still unset. UpdateProjection must
        ' run next so that ViewProjection combines the real projection.
        UpdateRotation(Quaternion.Identity)
        UpdateProjection()
    End Sub

    Public Sub OnResize(viewport As Viewport)
        OnResize(CType(viewport.Width, Integer), CType(viewport.Height, Integer))
    End Sub

    ''' <summary>
    ''' Recomputes the same size-dependent fields as the constructor and rebuilds the projection,
    ''' keeping orientation, target and zoom.
    ''' </summary>
    Public Sub OnResize(clientWidth As Integer, clientHeight As Integer)
        _ClientWidth = clientWidth
        _ClientHeight = clientHeight
        _Aspect = _ClientWidth / _ClientHeight
        _ClientHalfWidth = (_ClientWidth - 1) * 0.5F
        _ClientHalfHeight = (_ClientHeight - 1) * 0.5F

        If (clientWidth > clientHeight) Then
            _PixelScale = 2.0F / (_ClientHeight - 1)
        Else
            _PixelScale = 2.0F / (_ClientWidth - 1)
        End If

        UpdateProjection()
    End Sub

    ''' <summary>
    ''' Builds a world-space picking ray through the client pixel (posX, posY), with (0,0) at the
    ''' top-left corner.
    ''' </summary>
    Public Function GetRay(posX As Integer, posY As Integer) As Ray
        Dim pickRay As Ray
        If (_ProjOrtho = False) Then
            ' Converts the pixel to normalized device coordinates, then divides by the
            ' projection's scale terms to get a view-space direction at depth 1. For the centre
            ' pixel of an 800-wide view, 2 × 400 / 800 - 1 = 0, so the ray runs straight down the
            ' view axis.
            Dim vX As Single = (2.0F * posX / _ClientWidth - 1.0F) / _Projection.M11
            Dim vY As Single = (-2.0F * posY / _ClientHeight + 1.0F) / _Projection.M22
            Dim rayView As Ray
            ' Left-handed views look along +Z and right-handed views along -Z.
            If (_ProjRightHanded = True) Then
                rayView = New Ray(New Vector3(), New Vector3(vX, vY, -1.0F))
            Else
                rayView = New Ray(New Vector3(), New Vector3(vX, vY, 1.0F))
            End If
            ' The inverse view moves the origin to the eye position and rotates the direction into
            ' world space.
            Dim viewInvert As Matrix = Matrix.Invert(_View)
            pickRay = New Ray(Vector3.TransformCoordinate(rayView.Position, viewInvert), Vector3.TransformNormal(rayView.Direction, viewInvert))
        Else
            ' In ortho all rays are parallel. The origin is the pixel unprojected at depth 0, and
            ' the direction points to the same pixel unprojected at depth 1.
            Dim rayOrig As Vector3 = Vector3.Unproject(New Vector3(posX, posY, 0.0F), 0.0F, 0.0F, _ClientWidth, _ClientHeight, 0.0F, 1.0F, _ViewProjection)
            Dim p As Vector3 = Vector3.Unproject(New Vector3(posX, posY, 1.0F), 0.0F, 0.0F, _ClientWidth, _ClientHeight, 0.0F, 1.0F, _ViewProjection)
            p = Vector3.Subtract(p, rayOrig)
            pickRay = New Ray(rayOrig, p)
        End If

        pickRay.Direction.Normalize()
        Return pickRay
    End Function

    ''' <summary>
    ''' Target and zoom are written directly, bypassing the ZoomValue clamp. UpdateZoom briefly uses
    ''' the old rotation, and the final UpdateRotation places the eye using all three restored
    ''' values. Setting both quaternions makes the next drag start from the restored orientation.
    ''' </summary>
    Public Sub RestoreView(prevRotation As Quaternion, prevZoom As Single, prevTarget As Vector3)
        _CamTarget = prevTarget
        _Zoom = prevZoom
        UpdateZoom()
        _CurrentRotationQuaternion = prevRotation
        _LastRotationQuaternion = _CurrentRotationQuaternion
        UpdateRotation(_LastRotationQuaternion)
    End Sub

    Public Sub SetRotationByEulerAngles(yaw As Single, pitch As Single, roll As Single, Optional resetTarget As Boolean = True)
        ' Converts degrees to radians: 90 becomes about 1.5708.
        Dim yawRadians As Single = yaw / 180.0F * Math.PI
        Dim pitchRadians As Single = pitch / 180.0F * Math.PI
        Dim rollRadians As Single = roll / 180.0F * Math.PI

        ' By default the orbit returns to the world origin; pass False to keep the current target.
        If (resetTarget = True) Then
            _CamTarget = New Vector3(0.0F, 0.0F, 0.0F)
        End If

        _CurrentRotationQuaternion = Quaternion.RotationYawPitchRoll(yawRadians, pitchRadians, rollRadians)
        _CurrentRotationQuaternion = Quaternion.Normalize(_CurrentRotationQuaternion)
        ' Both quaternions are set so that a following drag builds on this orientation.
        _LastRotationQuaternion = _CurrentRotationQuaternion
        UpdateRotation(_LastRotationQuaternion)
    End Sub

    Public Sub SetRotationByQuaternion(rotationQuaternion As Quaternion)
        _CurrentRotationQuaternion = Quaternion.Normalize(rotationQuaternion)
        _LastRotationQuaternion = _CurrentRotationQuaternion
        UpdateRotation(_LastRotationQuaternion)
    End Sub


    ''' <summary>
    ''' Moves the target by the screen drag from startPos to endPos, measured with the matrix passed
    ''' as startProjection. The result is startTarget plus the delta, so each call during one drag
    ''' starts from the same state instead of adding to the previous call.
    ''' </summary>
    Public Sub PanByMouseMove(startPos As System.Drawing.Point, endPos As System.Drawing.Point, startTarget As Vector3, startProjection As Matrix)
        'Inverse perspective of points 
        Dim pt1 As Vector3 = Vector3.Unproject(New Vector3(startPos.X, startPos.Y, 0.0F), 0.0F, 0.0F, _ClientWidth, _ClientHeight, 0.0F, 1.0F, startProjection)
        Dim Pt2 As Vector3 = Vector3.Unproject(New Vector3(endPos.X, endPos.Y, 0.0F), 0.0F, 0.0F, _ClientWidth, _ClientHeight, 0.0F, 1.0F, startProjection)
        'Subtract points
        Dim delta As Vector3 = Pt2 - pt1

        ' The eye is rebuilt from the cached rotation offset, so panning never changes the
        ' orientation.
        _CamPosition.X = _RotatedPos.X
        _CamPosition.Y = _RotatedPos.Y
        _CamPosition.Z = _RotatedPos.Z

        'Create position delta vector
        Dim deltaPosition As Vector3
        'Different update for perspective or ortho proj
        If (_ProjOrtho = False) Then
            'Var to scale it and find drag at ~ same dist from object.
            Dim scale As Single = _Zoom * (1.0F / _NearZ)

            ' The scale is Zoom / NearZ because both points are unprojected at depth 0. With zoom
            ' 5 and near 0.2 the scale is 25, so a delta of 0.01 moves the target by 0.25.
            If (_ProjRightHanded = True) Then
                deltaPosition = _CamUp * (-delta.Y * scale) + _CamRight * (delta.X * scale)
            Else
                deltaPosition = _CamUp * (-delta.Y * scale) + _CamRight * (-delta.X * scale)
            End If

            'Scale by zoom distance
            _CamPosition *= _Zoom
        Else 'Ortho
            ' In ortho the delta is used without scaling, and the eye stays at the fixed _CenterZ
            ' distance.
            If (_ProjRightHanded = True) Then
                deltaPosition = _CamUp * -delta.Y + _CamRight * delta.X
            Else
                deltaPosition = _CamUp * -delta.Y + _CamRight * -delta.X
            End If

            'Scale by fixed center of zoom for ortho
            _CamPosition *= _CenterZ
        End If

        _CamTarget = startTarget + deltaPosition
        _CamPosition += _CamTarget

        ' Only the view is rebuilt; the projection does not depend on the target.
        UpdateView()
    End Sub

    'BallRadius, _ClientWidth and _ClientHeight should be constant
    'Must be called before each rotation start (either MouseStart or MouseMove)
    Public Sub RotateByMouseStart(mousePosition As System.Drawing.Point)
        _StartVector = MapToSphere(mousePosition)
        ' Cleared so that a click without any drag leaves the committed orientation untouched at
        ' RotateByMouseEnd.
        _Dragged = False
    End Sub

    'Always call OnMouseStart before OnMouseMove
    Public Sub RotateByMouseDrag(mousePosition As System.Drawing.Point)

        _Dragged = True
        _EndVector = MapToSphere(mousePosition)

        Dim q As Quaternion
        Dim u As Vector3 = New Vector3()
        ' The cross product gives the rotation axis, and its length is the sine of the angle
        ' between the two unit vectors. Below 0.001 the points are treated as the same, and the
        ' identity is used instead of normalizing a near-zero axis.
        u = Vector3.Cross(_StartVector, _EndVector)

        Dim axisLength As Single = u.Length

        If (axisLength > 0.001F) Then
            u = Vector3.Normalize(u)

            'Because MapToSphere returns normalized coordinates
            Dim dot As Single = Vector3.Dot(_StartVector, _EndVector)
            ' The quaternion uses the negated half angle, so the camera turns by omega in the
            ' opposite sense about the axis. For start (0,0,1) and an end 90 degrees away, omega
            ' is π/2, giving sin(-π/4) ≈ -0.7071 and cos(-π/4) ≈ 0.7071.
            Dim omega As Single = CType(Math.Acos(dot), Single)
            Dim sinHalfOmega As Single = CType(Math.Sin(-omega / 2.0F), Single)
            Dim cosHalfOmega As Single = CType(Math.Cos(-omega / 2.0F), Single)
            'Components are assigned one by one to avoid the "use of uninitialized value" warning of an object initializer
            q.X = u.X * sinHalfOmega
            q.Y = u.Y * sinHalfOmega
            q.Z = u.Z * sinHalfOmega
            q.W = cosHalfOmega
        Else
            q.X = 0.0F
            q.Y = 0.0F
            q.Z = 0.0F
            q.W = 1.0F
        End If

        ' The drag rotation is combined with the committed orientation, not the previous drag
        ' result, so each mouse event recomputes the whole drag from its start point.
        _CurrentRotationQuaternion = q * _LastRotationQuaternion
        UpdateRotation(_CurrentRotationQuaternion)
    End Sub

    Public Sub RotateByMouseEnd()
        If _Dragged = True Then
            ' Normalizing before committing stops rounding errors from building up over many
            ' drags.
            _CurrentRotationQuaternion = Quaternion.Normalize(_CurrentRotationQuaternion)
            _LastRotationQuaternion = _CurrentRotationQuaternion
        End If
    End Sub

    Public Sub ZoomByMouseWheel(wheelDelta As Single, speed As Single)
        ' Goes through ZoomValue so the result is clamped. For example, zoom 5, wheel delta 120
        ' and speed -0.01 give 3.8.
        ZoomValue = _Zoom + (wheelDelta * speed)
    End Sub

    ''' <summary>
    ''' Pans move the target along the camera's up or right axis through the Target setter, which
    ''' moves the eye along with it.
    ''' </summary>
    Public Sub PanUpDown(delta As Single)
        Dim deltaPosition As Vector3 = _CamUp * delta
        Target = _CamTarget + deltaPosition
    End Sub

    Public Sub PanLeftRight(delta As Single)
        Dim deltaPosition As Vector3 = _CamRight * delta
        If (_ProjRightHanded = True) Then
            Target = _CamTarget - deltaPosition
        Else
            Target = _CamTarget + deltaPosition
        End If
    End Sub

    Public Sub ZoomInOut(delta As Single)
        ZoomValue = _Zoom + delta
    End Sub


    Private Function ConstrainToAxis(axis As Vector3, pointOnSphere As Vector3) As Vector3
        Dim result As Vector3 = Vector3.Subtract(pointOnSphere, (axis * Vector3.Dot(axis, pointOnSphere)))
        Dim length As Single = result.Length

        If (length > 0.0F) Then
            If (result.Z < 0.0F) Then
                result = Vector3.Negate(result)
            End If

            result *= (1.0F / length)
        Else
            'If camera direction vector gets perpendicular to ray pos/target
            If axis.Z = 1.0F Then
                result = New Vector3(1.0F, 0.0F, 0.0F)
            Else
                result = Vector3.Normalize(New Vector3(-axis.Y, axis.X, 0.0F))
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Maps a client pixel to a unit vector. The pixel is centred, scaled so the shorter side spans
    ''' ±1, and divided by the ball radius. It is then lifted onto a sphere near the centre or onto
    ''' a hyperbolic sheet farther out.
    ''' </summary>
    Private Function MapToSphere(mousePosition As System.Drawing.Point) As Vector3
        Dim p As Vector2 = New Vector2()
        p.X = CType(mousePosition.X - _ClientHalfWidth, Single)
        p.Y = CType(mousePosition.Y - _ClientHalfHeight, Single)

        'Flip so +Y is top, +X to the right
        p.X = p.X * _PixelScale / _BallRadius
        p.Y = -p.Y * _PixelScale / _BallRadius

        'Right-handed (not confirmed)
        If (_ProjRightHanded = False) Then
            p.X = -p.X
        End If

        Dim magnitude As Single = p.Length()

        Dim pt As Vector3
        ' Below r/√2 the point lies on the sphere z = sqrt(r² - d²). Beyond it, z = (r²/2) / d,
        ' which equals the sphere's height at the boundary and stays positive far out. For 800x600
        ' and r = 1, a click at (699.5, 299.5) gives d ≈ 1.0017, so z ≈ 0.499 before normalizing.
        If (magnitude < _BallRadiusDivSqrt2) Then
            'Compute point onto spherical cap
            pt.X = p.X
            pt.Y = p.Y
            pt.Z = CType(Math.Sqrt(_BallRadiusSquared - magnitude * magnitude), Single)
        Else
            'Point outside sphere, so project onto the hyperbolic sheet
            pt.X = p.X
            pt.Y = p.Y
            pt.Z = _BallRadiusDivSqrt2Squared / magnitude
        End If

        ' Normalizing makes both branches unit length, which the acos in RotateByMouseDrag depends
        ' on.
        Return Vector3.Normalize(pt)
    End Function

    ''' <summary>
    ''' Perspective uses a fixed 45-degree vertical field of view. Ortho uses ZoomValue as the view
    ''' box height and height × aspect as the width, so zooming in ortho changes the projection
    ''' rather than the eye distance.
    ''' </summary>
    Private Sub UpdateProjection()
        If _ProjOrtho = False Then
            If _ProjRightHanded = True Then
                _Projection = Matrix.PerspectiveFovRH(_FovY, _Aspect, _NearZ, _FarZ)
            Else
                _Projection = Matrix.PerspectiveFovLH(_FovY, _Aspect, _NearZ, _FarZ)
            End If
        Else
            Dim viewHeight As Single = _Zoom

            If _ProjRightHanded = True Then
                _Projection = Matrix.OrthoRH(viewHeight * _Aspect, viewHeight, _NearZ, _FarZ)
            Else
                _Projection = Matrix.OrthoLH(viewHeight * _Aspect, viewHeight, _NearZ, _FarZ)
            End If
        End If

        ' Also refreshes View and ViewProjection, so callers of UpdateProjection do not need a
        ' separate UpdateView.
        UpdateView()

        'Histor/RTR/SLimDX defines near plane at zNear = distance from eye
        Dim halfAmbigHorzLookAngle As Single = 2.0F * CType(Math.Tan(_FovY / 2.0F), Single)
        _NearHeight = _NearZ * halfAmbigHorzLookAngle
        _FarHeight = _FarZ * halfAmbigHorzLookAngle
    End Sub

    ''' <summary>
    ''' Rotates the +Z offset and the +Y up vector by the quaternion, places the eye at target +
    ''' offset × distance, and derives direction and right from these. With the identity, zoom 5 and
    ''' the target at the origin: eye (0,0,5), direction (0,0,-1), right = Up × Direction =
    ''' (-1,0,0).
    ''' </summary>
    Private Sub UpdateRotation(rotationQuaternion As Quaternion)
        Dim rotationMatrix As Matrix = Matrix.RotationQuaternion(rotationQuaternion)

        'Vector pos is relative/translated from 0,0,0 (default Vector3() unit vector)
        _RotatedPos = Vector3.Transform(New Vector3(0.0F, 0.0F, 1.0F), rotationMatrix) 'Vector4

        _CamPosition.X = _RotatedPos.X
        _CamPosition.Y = _RotatedPos.Y
        _CamPosition.Z = _RotatedPos.Z

        If _ProjOrtho = False Then
            _CamPosition *= _Zoom
        Else
            _CamPosition *= _CenterZ
        End If

        _CamPosition += _CamTarget

        Dim rotUp As Vector4 = Vector3.Transform(New Vector3(0.0F, 1.0F, 0.0F), rotationMatrix)

        _CamUp.X = rotUp.X
        _CamUp.Y = rotUp.Y
        _CamUp.Z = rotUp.Z

        _CamDirection = Vector3.Subtract(_CamTarget, _CamPosition)
        _CamDirection = Vector3.Normalize(_CamDirection)
        _CamRight = Vector3.Cross(_CamUp, _CamDirection)
        _CamRight = Vector3.Normalize(_CamRight)
        UpdateView()
    End Sub

    Private Sub UpdateView()
        If _ProjRightHanded = True Then
            _View = Matrix.LookAtRH(_CamPosition, _CamTarget, _CamUp)
            _ViewProjection = _View * _Projection
        Else
            _View = Matrix.LookAtLH(_CamPosition, _CamTarget, _CamUp)
            _ViewProjection = _View * _Projection
        End If
    End Sub

    ''' <summary>
    ''' Moves the eye using the cached offset without recomputing up, direction or right, since
    ''' those do not depend on distance or target. In ortho the projection is rebuilt instead of
    ''' just the view, because the view box height follows ZoomValue.
    ''' </summary>
    Private Sub UpdateZoom()
        _CamPosition.X = _RotatedPos.X
        _CamPosition.Y = _RotatedPos.Y
        _CamPosition.Z = _RotatedPos.Z

        If _ProjOrtho = False Then
            _CamPosition *= _Zoom
            _CamPosition += _CamTarget
            UpdateView()
        Else
            _CamPosition *= _CenterZ
            _CamPosition += _CamTarget
            UpdateProjection()
        End If
    End Sub

End Class
