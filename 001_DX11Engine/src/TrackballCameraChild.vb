' Follower camera that keeps its own viewport size, zoom, handedness and projection mode, but
' takes its orientation from a quaternion passed to Sync, such as another camera's SyncOutput. It
' places its eye at a rotated +Z offset, scaled by ZoomValue in perspective or by the fixed
' _CenterZ in ortho. The target it orbits is set only once, to the world origin, in the
' constructor. There is no mouse handling, so every orientation change comes through Sync.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class TrackballCameraChild
    'Sync variables
    Private _RotatedPos As Vector4
    'Projection/LookAt variables
    Private _ClientWidth As Integer
    Private _ClientHeight As Integer
    Private _Aspect As Single
    Private _FovY As Single 'field-of-view (radians)
    Private _NearZ As Single
    Private _FarZ As Single
    ''' <summary>
    ''' Equals (FarZ - NearZ) / 2, which is 99.9 with the default planes, and is used as the eye
    ''' distance whenever Ortho is on.
    ''' </summary>
    Private _CenterZ As Single 'Sets the default center of scale for orthoProj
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

    'Properties - Projection/LookAt
    Public Property RightHanded As Boolean
        Get
            Return _ProjRightHanded
        End Get
        Set(value As Boolean)
            ' Rebuilds the projection and the view; the eye does not move.
            _ProjRightHanded = value
            UpdateProjection()
        End Set
    End Property

    Public Property Ortho As Boolean
        Get
            Return _ProjOrtho
        End Get
        Set(ByVal value As Boolean)
            _ProjOrtho = value
            ' Switching re-places the eye at the _Zoom or the ortho _CenterZ distance before the
            ' projection is rebuilt.
            UpdateZoom()
            UpdateProjection()
        End Set
    End Property

    ''' <summary>
    ''' Clamped to the range NearZ + 0.1 to FarZ. With the default planes, a request of 0.1 becomes
    ''' 0.3 and a request of 500 becomes 200.
    ''' </summary>
    Public Property ZoomValue As Single
        Get
            Return _Zoom
        End Get
        Set(value As Single)
            If (value < (_NearZ + 0.1)) Then 'eye position equal to at 
                value = _NearZ + 0.1F
            ElseIf (value > _FarZ) Then 'Cant see anything past FarZ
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


    ''' <summary>
    ''' The client height must be nonzero for the aspect. The orientation is the identity until the
    ''' first Sync. UpdateRotation runs before UpdateProjection, so ViewProjection is complete only
    ''' after the second call.
    ''' </summary>
    Public Sub New(clientWidth As Integer, clientHeight As Integer, Optional zNear As Single = 0.2F, Optional zFar As Single = 200.0F)
        _ClientWidth = clientWidth
        _ClientHeight = clientHeight
        _Aspect = _ClientWidth / _ClientHeight
        _FovY = 0.25F * Math.PI
        _NearZ = zNear
        _FarZ = zFar
        _CenterZ = (_FarZ - zNear) / 2.0F
        _CamPosition = New Vector3()
        _CamTarget = New Vector3()
        _CamDirection = New Vector3(0.0F, 0.0F, 1.0F)
        _CamUp = New Vector3(0.0F, 1.0F, 0.0F)
        _CamRight = New Vector3(1.0F, 0.0F, 0.0F)
        _Zoom = 5.0F 'Default setting for proj

        UpdateRotation(Quaternion.Identity)
        UpdateProjection()
    End Sub

    Public Sub OnResize(viewport As Viewport)
        OnResize(CType(viewport.Width, Integer), CType(viewport.Height, Integer))
    End Sub

    ''' <summary>
    ''' Only the aspect and the projection depend on size here; there is no pixel scale because
    ''' nothing maps mouse positions.
    ''' </summary>
    Public Sub OnResize(clientWidth As Integer, clientHeight As Integer)
        _ClientWidth = clientWidth
        _ClientHeight = clientHeight
        _Aspect = _ClientWidth / _ClientHeight
        UpdateProjection()
    End Sub

    ''' <summary>
    ''' Rebuilds position, up, direction, right and view from the given quaternion. Zoom, target and
    ''' projection mode stay the child's own, so it shares the orientation but not the distance.
    ''' </summary>
    Public Sub Sync(parentSyncOut As Quaternion)
        UpdateRotation(parentSyncOut)
    End Sub


    Private Sub UpdateProjection()
        If _ProjOrtho = False Then
            If _ProjRightHanded = True Then
                _Projection = Matrix.PerspectiveFovRH(_FovY, _Aspect, _NearZ, _FarZ)
            Else
                _Projection = Matrix.PerspectiveFovLH(_FovY, _Aspect, _NearZ, _FarZ)
            End If
        Else
            ' In ortho the view box height is ZoomValue, so zooming changes the projection.
            Dim viewHeight As Single = _Zoom

            If _ProjRightHanded = True Then
                _Projection = Matrix.OrthoRH(viewHeight * _Aspect, viewHeight, _NearZ, _FarZ)
            Else
                _Projection = Matrix.OrthoLH(viewHeight * _Aspect, viewHeight, _NearZ, _FarZ)
            End If
        End If

        UpdateView()
    End Sub

    ''' <summary>
    ''' With the identity, zoom 5 and the origin target: eye (0,0,5), direction (0,0,-1), up (0,1,0)
    ''' and right (-1,0,0).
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
    ''' Reuses the offset from the last Sync or from the constructor. In ortho the projection is
    ''' rebuilt too, because its size follows ZoomValue.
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
