Imports System.Reflection
Imports System.Windows.Forms
Imports DX11Engine
Imports SlimDX

''' <summary>Cameras moved by their calls and by MouseProvider's events.</summary>
Public Class CameraTests
    Private Shared Sub Near(expected As Vector3, actual As Vector3)
        Assert.True((expected - actual).Length() < 0.001F, $"expected {expected}, got {actual}")
    End Sub

    ''' <summary>Raises a control's protected On... mouse handler, as a real mouse would.</summary>
    Private Shared Sub Raise(c As Control, handler As String, button As MouseButtons, x As Integer, y As Integer, Optional delta As Integer = 0)
        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New MouseEventArgs(button, 1, x, y, delta)})
    End Sub

    <Fact>
    Public Sub MouseProviderEventsDriveTheTrackball()
        Using f As New Form With {.ClientSize = New Drawing.Size(400, 300)}
            Dim p As New Panel With {.Dock = DockStyle.Fill}
            f.Controls.Add(p)
            f.Show()
            Dim cam As New TrackballCamera(400, 300)
            Dim seen As New List(Of MouseProvider.MouseEvents)
            Dim mouse As New MouseProvider(p)
            ' Routed as a caller (the viewer) does: left button rotates, the wheel zooms.
            AddHandler mouse.OnControlMouseChanges,
                Sub(d As MouseProvider.MouseData)
                    seen.Add(d.MouseEvent)
                    Select Case d.MouseEvent
                        Case MouseProvider.MouseEvents.LeftDown
                            cam.RotateByMouseStart(d.Position)
                        Case MouseProvider.MouseEvents.LeftDrag
                            cam.RotateByMouseDrag(d.Position)
                        Case MouseProvider.MouseEvents.LeftUp
                            cam.RotateByMouseEnd()
                        Case MouseProvider.MouseEvents.Wheel
                            cam.ZoomByMouseWheel(d.WheelDelta, 2)
                    End Select
                End Sub
            Dim dir0 = cam.Direction
            Raise(p, "OnMouseMove", MouseButtons.None, 200, 150)
            Raise(p, "OnMouseDown", MouseButtons.Left, 200, 150)
            Threading.Thread.Sleep(200)
            Raise(p, "OnMouseMove", MouseButtons.Left, 220, 150)
            Raise(p, "OnMouseMove", MouseButtons.Left, 260, 150)
            Raise(p, "OnMouseUp", MouseButtons.Left, 260, 150)
            Assert.Equal({MouseProvider.MouseEvents.Move, MouseProvider.MouseEvents.LeftDown, MouseProvider.MouseEvents.LeftDown,
                          MouseProvider.MouseEvents.LeftDrag, MouseProvider.MouseEvents.LeftUp}, seen.ToArray())
            Assert.Equal(-40, mouse.Data.PositionDelta.X)
            ' A horizontal drag turns the view about the vertical axis: Y of the direction stays 0.
            Assert.True((cam.Direction - dir0).Length() > 0.1F)
            Assert.Equal(0.0F, cam.Direction.Y, 2)
            Near(cam.Target - cam.Direction * cam.ZoomValue, cam.Position)
            ' The inset camera follows the rotation.
            Dim child As New TrackballCameraChild(200, 200)
            child.Sync(cam.SyncOutput)
            Near(cam.Direction, child.Direction)

            Dim zoom0 = cam.ZoomValue
            Raise(p, "OnMouseWheel", MouseButtons.None, 260, 150, -120)
            Assert.Equal(zoom0 - 2, cam.ZoomValue)
            ' The double-click the viewer picks with carries the position.
            Raise(p, "OnMouseDoubleClick", MouseButtons.Left, 50, 60)
            Assert.Equal(MouseProvider.MouseEvents.DoubleClick, seen.Last())
            Assert.Equal(New Drawing.Point(50, 60), mouse.Data.Position)
        End Using
    End Sub

    <Fact>
    Public Sub WalkingCamerasMoveByTheirCalls()
        ' First-person: yaw a quarter turn to look along +X, walk 5, and pick straight ahead.
        Dim fpv As New FpvCamera(400, 300)
        fpv.Yaw(CSng(Math.PI / 2))
        fpv.Walk(5)
        Near(New Vector3(5, 1, 0), fpv.Position)
        Dim ray = fpv.GetRay(200, 150)
        Near(fpv.Position, ray.Position)
        Near(New Vector3(1, 0, 0), ray.Direction)
        ' A ray through a corner pixel projects back onto that pixel.
        ray = fpv.GetRay(0, 0)
        Dim onScreen = Vector3.Project(ray.Position + ray.Direction * 10, 0, 0, 400, 300, 0, 1, fpv.ViewProjection)
        Assert.Equal(0.0F, onScreen.X, 2) : Assert.Equal(0.0F, onScreen.Y, 2)

        ' Dome: rotating keeps the eye on the circle around the target, walking moves the target on the ground.
        Dim dome As New DomeCamera(400, 300)
        Dim r0 = (dome.Position - dome.Target).Length()
        dome.Rotate(0.7F)
        Assert.Equal(r0, (dome.Position - dome.Target).Length(), 3)
        dome.Walk(2)
        Assert.Equal(0.0F, dome.Target.Y)
        Assert.Equal(2.0F, dome.Target.Length(), 3)

        ' Orbit camera and its child: the child follows the parent's angles.
        Dim cam As New Camera(400, 300)
        cam.SetAbsolute(90, 0, 0)
        Dim child As New CameraChild(200, 200)
        child.Sync(cam.SyncOutput)
        Near(cam.Direction, child.Direction)
    End Sub

    <Fact>
    Public Sub OrbitCamerasKeepAUsableViewAfterOrthoZeroZoomAndZeroHeight()
        ' Leaving ortho mode puts the eye back at the zoom distance, a zoom of 0 keeps the eye off the target,
        ' and a zero height keeps the last projection; the parent and the child camera alike.
        For Each cam In New Object() {New Camera(200, 200), New CameraChild(200, 200)}
            cam.Ortho = True
            cam.SetAbsolute(30, 10, 0)
            cam.Ortho = False
            Dim eye As Vector3 = cam.Position, target As Vector3 = cam.Target
            Assert.Equal(5.0F, (eye - target).Length(), 3)
            cam.ZoomValue = 0
            Dim direction As Vector3 = cam.Direction
            Assert.Equal(1.0F, direction.Length(), 3)
            cam.OnResize(0, 0)
            Dim projection As Matrix = cam.Projection
            Assert.False(Single.IsNaN(projection.M11))
        Next
        ' The trackball cameras put the eye at the fixed ortho distance, (200 - 0.2) / 2, on switching into ortho.
        For Each cam In New Object() {New TrackballCamera(200, 200), New TrackballCameraChild(200, 200)}
            cam.Ortho = True
            Dim eye As Vector3 = cam.Position, target As Vector3 = cam.Target
            Assert.Equal(99.9F, (eye - target).Length(), 3)
        Next
    End Sub
End Class
