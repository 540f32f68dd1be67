' Follower orbit camera with the same yaw/pitch/roll sphere around a target, the same zoom clamp
' and the same perspective or orthographic, left- or right-handed projection as Camera. It has no
' mouse handling, panning or picking. Its angles come either from SetAbsolute in degrees or from
' Sync, which takes the radian triple that Camera.SyncOutput produces. A second view can therefore
' mirror another camera's orientation while keeping its own zoom and viewport. UpdateRotation
' caches the rotated offset, UpdateZoom rescales it, and each change ends in UpdateView.
Imports SlimDX

Public Class CameraChild
    Private _ClientWidth As Integer
    Private _ClientHeight As Integer
    Private _NearZ As Single
    Private _FarZ As Single
    Private _CenterZ As Single
    Private _Aspect As Single
    Private _FovY As Single
    Private _NearHeight As Single
    Private _FarHeight As Single
    Private _ProjRightHanded As Boolean = False
    Private _ProjOrtho As Boolean = False

    Private _View As Matrix
    Private _Projection As Matrix
    Private _ViewProjection As Matrix

    Private _CamPosition As Vector3
    Private _CamTarget As Vector3

    Private _CamDirection As Vector3
    Private _CamUp As Vector3
    Private _CamRight As Vector3

    Private _Zoom As Single
    Private _Yaw As Single
    Private _Pitch As Single
    Private _Roll As Single

    Private _RotatedPos As Vector4
    Private _GlobalUp As Vector3
    Private _GlobalForward As Vector3

    Public Sub New(ClientWidth As Integer, ClientHeight As Integer, Optional zNear As Single = 0.1F, Optional zFar As Single = 100.0F)
        _ClientWidth = ClientWidth
        _ClientHeight = ClientHeight
        _NearZ = zNear
        _FarZ = zFar
        ' Half the near-to-far span, 49.95 with the defaults, used as the eye distance in ortho
        ' mode.
        _CenterZ = (_FarZ - zNear) / 2.0F
        _GlobalUp = New Vector3(0.0F, 1.0F, 0.0F)
        _GlobalForward = New Vector3(0.0F, 0.0F, 1.0F)
        _Zoom = 5

        ' The eye and axes are built first. UpdateProjection then supplies the real projection and
        ' rebuilds ViewProjection.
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
            _ProjOrtho = value
            ' Projection first, then the eye is moved to the new mode's distance.
            UpdateProjection()
            UpdateRotation()
        End Set
    End Property

    Public Property ZoomValue As Single
        Get
            Return _Zoom
        End Get
        Set(value As Single)
            ' Values of zero or below become 0.1, and values above _FarZ are capped.
            If value <= 0 Then
                value = 0.1F
            ElseIf value > _FarZ Then
                value = _FarZ
            End If
            _Zoom = value
            ' Rescales the cached offset without touching the angles. In ortho mode this resizes
            ' the projection instead.
            UpdateZoom()
        End Set
    End Property

    Public ReadOnly Property Position As Vector3
        Get
            Return _CamPosition
        End Get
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
        ' Single sizes are rounded by CInt. A zero height keeps the old projection.
        _ClientWidth = CInt(viewport.Width)
        _ClientHeight = CInt(viewport.Height)

        UpdateProjection()
    End Sub

    Public Sub OnResize(clientWidth As Integer, clientHeight As Integer)
        _ClientWidth = clientWidth
        _ClientHeight = clientHeight

        UpdateProjection()
    End Sub

    Public Sub SetAbsolute(yaw As Single, pitch As Single, roll As Single)
        ' Degrees become radians, and the target returns to the origin.
        _Yaw = GetRadiant(yaw)
        _Pitch = GetRadiant(pitch)
        _Roll = GetRadiant(roll)

        _CamTarget = New Vector3(0.0F, 0.0F, 0.0F)
        UpdateRotation()
    End Sub

    Public Sub Sync(parentSyncOut As Vector3)
        ' Values are taken as radians without conversion, unlike in SetAbsolute. The target is
        ' left where it is, so the child copies the orientation but keeps its own target and
        ' distance.
        _Yaw = parentSyncOut.X
        _Pitch = parentSyncOut.Y
        _Roll = parentSyncOut.Z

        UpdateRotation()
    End Sub

    Private Sub UpdateProjection()
        ' Avoids a zero-height aspect division by keeping the previous matrix and only refreshing
        ' the view.
        If _ClientHeight <= 0 Then
            UpdateView()
            Return
        End If
        _Aspect = CSng(_ClientWidth) / CSng(_ClientHeight)
        _FovY = 0.7853982F

        If _ProjOrtho = False Then
            If _ProjRightHanded = True Then
                _Projection = Matrix.PerspectiveFovRH(_FovY, _Aspect, _NearZ, _FarZ)
            Else
                _Projection = Matrix.PerspectiveFovLH(_FovY, _Aspect, _NearZ, _FarZ)
            End If
        Else
            ' The zoom value is the visible height: zoom 5 at aspect 2 shows 10 by 5 world units.
            Dim scale As Single = _Zoom
            If _ProjRightHanded = True Then
                _Projection = Matrix.OrthoRH(scale * _Aspect, scale, _NearZ, _FarZ)
            Else
                _Projection = Matrix.OrthoLH(scale * _Aspect, scale, _NearZ, _FarZ)
            End If
        End If

        UpdateView()
    End Sub

    Private Sub UpdateRotation()
        ' With zero angles the rotated forward axis is (0, 0, 1), so the eye sits at target + (0,
        ' 0, zoom).
        Dim rotation As Matrix = Matrix.RotationYawPitchRoll(_Yaw, _Pitch, _Roll)

        _RotatedPos = Vector3.Transform(_GlobalForward, rotation)
        _CamPosition.X = _RotatedPos.X
        _CamPosition.Y = _RotatedPos.Y
        _CamPosition.Z = _RotatedPos.Z

        If _ProjOrtho = False Then
            _CamPosition *= _Zoom
        Else
            ' Ortho fixes the eye at _CenterZ from the target.
            _CamPosition *= _CenterZ
        End If

        _CamPosition = Vector3.Add(_CamPosition, _CamTarget)

        Dim rotatedUp As Vector4 = Vector3.Transform(_GlobalUp, rotation)
        _CamUp.X = rotatedUp.X
        _CamUp.Y = rotatedUp.Y
        _CamUp.Z = rotatedUp.Z

        _CamDirection = Vector3.Subtract(_CamTarget, _CamPosition)
        _CamDirection.Normalize()

        ' Right is Cross(up, direction), which is screen right for left-handed views.
        _CamRight = Vector3.Cross(_CamUp, _CamDirection)
        _CamRight.Normalize()

        UpdateView()
    End Sub

    Private Sub UpdateZoom()
        ' Reuses the offset cached by the last UpdateRotation, so only the distance and target
        ' change here.
        _CamPosition.X = _RotatedPos.X
        _CamPosition.Y = _RotatedPos.Y
        _CamPosition.Z = _RotatedPos.Z

        If _ProjOrtho = False Then
            'Focus Plan scaling
            _CamPosition *= _Zoom
            _CamPosition += _CamTarget

            UpdateView()
        Else
            ' In ortho the distance is fixed, and UpdateProjection carries the zoom and also
            ' rebuilds the view.
            _CamPosition *= _CenterZ
            _CamPosition += _CamTarget
            'Update Ortho View
            UpdateProjection()
        End If
    End Sub

    Private Sub UpdateView()
        ' View * Projection applies the view first in SlimDX's row-vector order.
        If _ProjRightHanded = True Then
            _View = Matrix.LookAtRH(_CamPosition, _CamTarget, _CamUp)
            _ViewProjection = _View * _Projection
        Else
            _View = Matrix.LookAtLH(_CamPosition, _CamTarget, _CamUp)
            _ViewProjection = _View * _Projection
        End If
    End Sub

    Private Function GetRadiant(degree As Single) As Single
        ' 180 degrees gives π.
        Return CSng(degree / 180.0F * Math.PI)
    End Function

End Class
