' Declares the user32 calls that AppAnalyse uses to enumerate windows, read their rectangles and
' fetch their text, with the constants those calls take.
Imports VB = Microsoft.VisualBasic
Module AppAnalyse_API
	''' <summary>
	''' Field order matches the Win32 RECT that GetWindowRect fills: left, top, right, bottom.
	''' </summary>
	Structure RECT
		Dim left_Renamed As Integer
		Dim top As Integer
		Dim right_Renamed As Integer
		Dim bottom As Integer
	End Structure
	''' <summary>
	''' GetWindow command values. AppAnalyse uses GW_CHILD to descend and GW_HWNDNEXT to step across
	''' siblings.
	''' </summary>
	Public Const GW_HWNDFIRST As Short = 0
	Public Const GW_HWNDLAST As Short = 1
	Public Const GW_HWNDNEXT As Short = 2
	Public Const GW_HWNDPREV As Short = 3
	Public Const GW_OWNER As Short = 4
	Public Const GW_CHILD As Short = 5
	Declare Function GetWindow Lib "user32.dll" (ByVal hWnd As Integer, ByVal wCmd As Integer) As Integer

	Declare Function GetDesktopWindow Lib "user32.dll" () As Integer

	Declare Function GetWindowRect Lib "user32.dll" (ByVal hWnd As Integer, ByRef lpRect As RECT) As Integer

	Public Const WM_GETTEXT As Integer = &HD
	Public Const WM_GETTEXTLENGTH As Integer = &HE

	Public Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As System.Runtime.InteropServices.HandleRef, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

	''' <summary>
	''' This StringBuilder overload lets WM_GETTEXT write the text into a buffer sized by the
	''' caller. The IntPtr overload above serves WM_GETTEXTLENGTH.
	''' </summary>
	Public Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As System.Runtime.InteropServices.HandleRef, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As System.Text.StringBuilder) As IntPtr
End Module
