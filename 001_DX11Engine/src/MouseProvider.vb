' Turns WinForms mouse events from one control into a single MouseData record and republishes each
' change through OnControlMouseChanges. Button-down times are recorded per button, and Movement
' compares elapsed ticks against WAIT_MS to decide when a held button becomes a drag. ButtonUp
' clears that state, and ButtonClick ignores clicks while it is still set. Every handler updates
' the shared _Data before raising the event, so subscribers receive a copy of the latest state,
' with fields from earlier events carried over.
Imports System.Drawing
Imports System.Windows.Forms

Public Class MouseProvider
	''' <summary>
	''' Hold threshold in milliseconds; Movement scales it by 10000 ticks per millisecond, giving
	''' 1,500,000 ticks.
	''' </summary>
	Private Const WAIT_MS As Long = 150

	Public Enum MouseEvents
		Move
		Wheel
		LeftDown
		MiddleDown
		RightDown
		LeftClick
		MiddleCLick
		RightCLick
		LeftUp
		MiddleUp
		RightUp
		LeftDrag
		MiddleDrag
		RightDrag
		DoubleClick
	End Enum

	Public Structure MouseData
		Public MouseEvent As MouseEvents
		Public Center As Point
		Public Position As Point
		Public PositionDelta As Point
		Public MouseKey As MouseButtons
		Public WheelDelta As Single
	End Structure

	Private _Data As MouseData = New MouseData()
	Public ReadOnly Property Data As MouseData
		Get
			Return _Data
		End Get
	End Property


	''' <summary>
	''' DateTime.Now tick counts taken at the last down of each button.
	''' </summary>
	Private _LStart, _RStart, _MStart As Long      'Timer stuff
	''' <summary>
	''' Set once a button has been held past WAIT_MS while moving, and cleared on that button's up.
	''' </summary>
	Private _LHold, _MHold, _RHold As Boolean

	Public Sub New(control As Control, Optional legacy As Boolean = False)
		'Control events
		AddHandler control.MouseMove, AddressOf Movement
		AddHandler control.MouseDown, AddressOf ButtonDown
		AddHandler control.MouseUp, AddressOf ButtonUp
		AddHandler control.MouseClick, AddressOf ButtonClick
		AddHandler control.MouseDoubleClick, AddressOf ButtonDoubleClick

		' Legacy support
		If legacy Then
			' In legacy mode the wheel events are taken from the containing form rather than the
			' control.
			Dim f = control.FindForm()
			AddHandler f.MouseWheel, AddressOf WheelScroll
		Else
			AddHandler control.MouseWheel, AddressOf WheelScroll
		End If

		'Initialize control variables
		_Data.Center = Center(Cursor.Clip.Width, Cursor.Clip.Height)
		' Center is half the cursor clip size, e.g. 1920 x 1080 gives (960, 540); the cursor is
		' moved there, and Position starts as that point in client coordinates.
		Cursor.Position = _Data.Center
		_Data.Position = control.PointToClient(_Data.Center)
		' PositionDelta starts as the centre point itself rather than a zero delta, until the
		' first move overwrites it.
		_Data.PositionDelta = _Data.Center

	End Sub

	Public Event OnControlMouseChanges(Data As MouseData)


	Private Sub ButtonClick(s As Object, e As MouseEventArgs)
		Select Case e.Button
			Case MouseButtons.Left
				' A click is not reported while the hold flag for that button is still set, as it
				' is after a drag.
				If _LHold Then Exit Sub
				_Data.MouseEvent = MouseEvents.LeftClick
			Case MouseButtons.Right
				If _RHold Then Exit Sub
				_Data.MouseEvent = MouseEvents.RightCLick
			Case MouseButtons.Middle
				If _MHold Then Exit Sub
				_Data.MouseEvent = MouseEvents.MiddleCLick
			Case Else
				Exit Sub            '  Invalid button passed exit sub
		End Select
		_Data.MouseKey = e.Button
		RaiseEvent OnControlMouseChanges(_Data)
	End Sub

	Private Sub ButtonDoubleClick(s As Object, e As MouseEventArgs)
		' Any button; MouseKey tells which, Position where.
		_Data.MouseEvent = MouseEvents.DoubleClick
		_Data.MouseKey = e.Button
		_Data.Position = e.Location
		RaiseEvent OnControlMouseChanges(_Data)
	End Sub

	Private Sub ButtonDown(s As Object, e As MouseEventArgs)
		Select Case e.Button
			Case MouseButtons.Left
				_LStart = DateTime.Now.Ticks
				_Data.MouseEvent = MouseEvents.LeftDown
			Case MouseButtons.Right
				_RStart = DateTime.Now.Ticks
				_Data.MouseEvent = MouseEvents.RightDown
			Case MouseButtons.Middle
				_MStart = DateTime.Now.Ticks
				_Data.MouseEvent = MouseEvents.MiddleDown
			Case Else
				Exit Sub            '  Invalid button passed exit sub
		End Select
		_Data.MouseKey = e.Button
		RaiseEvent OnControlMouseChanges(_Data)
	End Sub

	Private Sub ButtonUp(s As Object, e As MouseEventArgs)
		Select Case e.Button
			Case MouseButtons.Left
				_LHold = False
				_Data.MouseEvent = MouseEvents.LeftUp
			Case MouseButtons.Right
				_RHold = False
				_Data.MouseEvent = MouseEvents.RightUp
			Case MouseButtons.Middle
				_MHold = False
				_Data.MouseEvent = MouseEvents.MiddleUp
			Case Else
				Exit Sub            '  Invalid button passed exit sub
		End Select
		' MouseKey is reset to None on release, and later events keep that value until another
		' down, click or double click sets it.
		_Data.MouseKey = MouseButtons.None
		RaiseEvent OnControlMouseChanges(_Data)
	End Sub


	Private Sub Movement(s As Object, e As MouseEventArgs)
		Select Case e.Button
			Case MouseButtons.Left
				If _LHold Then
					_Data.MouseEvent = MouseEvents.LeftDrag
				Else
					' Elapsed ticks since the down are compared with the threshold. A move 200 ms
					' after the press is 2,000,000 ticks, over 1,500,000, so the hold flag is set;
					' on that move MouseEvent keeps its previous value, and the drag is reported
					' from the next move.
					If DateTime.Now.Ticks - _LStart > WAIT_MS * 10000 Then
						_LHold = True
					Else
						_Data.MouseEvent = MouseEvents.Move
					End If
				End If
			Case MouseButtons.Right
				If _RHold Then
					_Data.MouseEvent = MouseEvents.RightDrag
				Else
					If DateTime.Now.Ticks - _RStart > WAIT_MS * 10000 Then
						_RHold = True
					Else
						_Data.MouseEvent = MouseEvents.Move
					End If
				End If
			Case MouseButtons.Middle
				If _MHold Then
					_Data.MouseEvent = MouseEvents.MiddleDrag
				Else
					If DateTime.Now.Ticks - _MStart > WAIT_MS * 10000 Then
						_MHold = True
					Else
						_Data.MouseEvent = MouseEvents.Move
					End If
				End If
			Case Else
				_Data.MouseEvent = MouseEvents.Move
		End Select
		' The delta is previous minus current, so moving from X 100 to X 90 gives +10; Position is
		' then updated for the next move.
		_Data.PositionDelta.X = _Data.Position.X - e.X
		_Data.PositionDelta.Y = _Data.Position.Y - e.Y
		_Data.Position = e.Location
		RaiseEvent OnControlMouseChanges(_Data)
	End Sub

	Private Sub WheelScroll(s As Object, e As MouseEventArgs)
		' Only the sign of Delta is kept, so each wheel event is one step of -1 or +1, and a zero
		' Delta counts as +1.
		If e.Delta < 0 Then
			_Data.WheelDelta = -1.0F
		Else
			_Data.WheelDelta = 1.0F
		End If
		_Data.MouseEvent = MouseEvents.Wheel
		RaiseEvent OnControlMouseChanges(_Data)
	End Sub


	''' <summary>
	''' CInt rounds half to even, so a width of 1001 gives 500, since 500.5 rounds down.
	''' </summary>
	Private Function Center(width As Integer, height As Integer) As Point
		Return New Point() With {
			.X = CInt(width * 0.5),
			.Y = CInt(height * 0.5)
		   }
	End Function
End Class
