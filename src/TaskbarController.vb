' Reads and changes the taskbar's state through SHAppBarMessage. IsAlwaysOnTop asks the shell for
' the state and maps it to a Boolean. SetAlwaysOnTop turns a Boolean into a state value, finds the
' taskbar window by class name and hands both to SetTaskbarState, which sends the change and
' reports failure.
Option Strict On
Option Explicit On
<System.Runtime.InteropServices.ProgId("ITaskbarExtention_NET.ITaskbarExtention")> Friend NotInheritable Class TaskbarController
#Region "AutoHide"

	Private Structure NativeRect
		Dim Left As Integer
		Dim Top As Integer
		Dim Right As Integer
		Dim Bottom As Integer
	End Structure

	''' <summary>
	''' Layout follows the native structure field by field, since it is passed by reference to the
	''' shell.
	''' </summary>
	Private Structure AppBarData
		Dim CbSize As Integer
		Dim WindowHandle As IntPtr
		Dim CallbackMessage As Integer
		Dim Edge As Integer
		Dim Rect As TaskbarController.NativeRect
		Dim LParam As IntPtr
	End Structure

	Private Declare Function SHAppBarMessage Lib "shell32.dll" Alias "SHAppBarMessage" (ByVal dwMessage As Integer, ByRef pData As TaskbarController.AppBarData) As Integer

	Private Declare Function SetWindowPos Lib "user32" Alias "SetWindowPos" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

	Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

	Private Function GetTaskbarState() As Short
		Dim data As TaskbarController.AppBarData 'Appbardata structure

		' The raw return value is narrowed to Short and interpreted by IsAlwaysOnTop.
		GetTaskbarState = CShort(TaskbarController.SHAppBarMessage(4, data))

	End Function

	Private Function FindTaskbarWindow() As IntPtr
		Dim className As String = ResourceStrings.GetString(-1015024641)
		Dim windowName As String = String.Empty

		FindTaskbarWindow = TaskbarController.FindWindow(className, windowName)

	End Function

	Private Sub SetTaskbarState(ByRef windowHandle As IntPtr, ByRef state As Integer)
		Dim data As TaskbarController.AppBarData 'Appbardata structure
		Dim result As Integer

		data.CbSize = Runtime.InteropServices.Marshal.SizeOf(data)
		data.WindowHandle = windowHandle
		' The requested state travels in LParam as a pointer-sized integer.
		data.LParam = New IntPtr(state)

		result = TaskbarController.SHAppBarMessage(10, data)

		' A zero result is only shown in a message box, and no exception is raised.
		If result = 0 Then
			MsgBox(ResourceStrings.GetString(-1015024685), MsgBoxStyle.Critical, ResourceStrings.GetString(-1015024861))
		End If
	End Sub

	Public Function IsAlwaysOnTop() As Boolean
		' Any value other than these four leaves the default False.
		Select Case GetTaskbarState()
			Case 0
				IsAlwaysOnTop = False
			Case 2
				IsAlwaysOnTop = True
			Case 1
				IsAlwaysOnTop = False
			Case 3
				IsAlwaysOnTop = True
		End Select
	End Function

	Public Sub SetAlwaysOnTop(ByVal alwaysOnTop As Boolean)
		Dim state As Integer
		state = 0

		' CShort(True) is -1, so True gives Abs(-1)*2 = 2 and False gives 0, the values
		' IsAlwaysOnTop reads as on top and not on top.
		state = CShort(Math.Abs(CShort(alwaysOnTop)) * 2)

		SetTaskbarState(FindTaskbarWindow(), state)

	End Sub

#End Region

End Class
