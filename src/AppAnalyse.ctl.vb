' Builds a snapshot of the windows under the desktop, recording each one's screen rectangle and
' text both as XML in XmlObject and as a TreeView hierarchy. Refresh clears both, records the
' desktop, then hands its first child to recurseChildren, which walks each sibling chain
' depth-first. AppendAnalysis does the per-window work, so both trees grow in the same order and
' each tree node is keyed by "#" plus its window handle.
Option Strict Off
Option Explicit On
Imports MSXML
'
'		Defines the Toolbox bitmap.
'
<System.Runtime.InteropServices.ProgId("AppAnalyse_NET.AppAnalyse"), System.Drawing.ToolboxBitmap(GetType(AppAnalyse), "AppAnalyse.ToolboxBitmap")> _
Public Class AppAnalyse
	Inherits System.Windows.Forms.UserControl

	''' <summary>
	''' Refresh assigns a new document each time, so a reference taken before a refresh still points
	''' at the earlier snapshot.
	''' </summary>
	Public XmlObject As MSXML.DOMDocument

	Private Sub UserControl_Initialize()
		XmlObject = New MSXML.DOMDocument
		Refresh()
	End Sub

	''' <summary>
	''' Keeps the tree filling the whole control.
	''' </summary>
	Private Sub AppAnalyse_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

		TreeView.Width = Me.Width
		TreeView.Height = Me.Height

	End Sub

	Public Overrides Sub Refresh()
		Dim lngDeskWindowHWND, lngChildHwnd As Object

		Dim xmlnewElement As IXMLDOMNode
		Dim newElement As IXMLDOMElement

		lngDeskWindowHWND = AppAnalyse_API.GetDesktopWindow
		lngChildHwnd = AppAnalyse_API.GetWindow(lngDeskWindowHWND, AppAnalyse_API.GW_CHILD)
		TreeView.Nodes.Clear()
		' A document holds one root element, so each scan starts a new one.
		XmlObject = New MSXML.DOMDocument

		newElement = XmlObject.createElement("window")
		xmlnewElement = XmlObject.appendChild(newElement)
		AppendAnalysis(xmlnewElement, lngDeskWindowHWND)

		' The desktop node must already exist, because each child node is added under the key
		' built from its parent's handle.
		recurseChildren(xmlnewElement, lngChildHwnd, lngDeskWindowHWND)

	End Sub
	Private Function recurseChildren(ByRef XMLParent As IXMLDOMNode, ByRef childHwnd As Object, ByRef parentHwnd As Object) As Object
		Dim lngGetChildHwnd As Object
		Dim count As Object = 1

		' Walks one sibling chain. Because childHwnd is passed by reference, the caller's variable
		' is left at zero when the loop ends.
		Do Until childHwnd = 0

			Dim newElement As IXMLDOMElement
			Dim xmlnewElement As IXMLDOMNode

			newElement = XmlObject.createElement("window")
			xmlnewElement = XMLParent.appendChild(newElement)
			' The parent's node is added before recursing, so its key exists when its children
			' attach. count is the 1-based position among siblings and labels windows that have no
			' text.
			AppendAnalysis(xmlnewElement, childHwnd, parentHwnd, count)
			count = count + 1
			lngGetChildHwnd = AppAnalyse_API.GetWindow(childHwnd, AppAnalyse_API.GW_CHILD)
			recurseChildren(xmlnewElement, lngGetChildHwnd, childHwnd)

			childHwnd = AppAnalyse_API.GetWindow(childHwnd, AppAnalyse_API.GW_HWNDNEXT)
		Loop

	End Function
	Private Function AppendAnalysis(ByRef Parent_Renamed As IXMLDOMNode, ByRef childHwnd As Object, Optional ByRef parentHwnd As Object = Nothing, Optional ByRef ZCount As Object = Nothing) As Object
		Dim L, i As Integer
		Dim RECT As AppAnalyse_API.RECT
		Dim NodeText As Object
		Dim TextAttributeWidth, TextAttributeHeigth, TextAttributeLeft, TextAttributeTop, TextAttributeText As Object
		Dim hWndRef As System.Runtime.InteropServices.HandleRef
		Dim textBuffer As System.Text.StringBuilder

		TextAttributeWidth = XmlObject.createElement("Width")
		TextAttributeHeigth = XmlObject.createElement("Heigth")
		TextAttributeLeft = XmlObject.createElement("Left")
		TextAttributeTop = XmlObject.createElement("Top")
		TextAttributeText = XmlObject.createElement("Text")
		' Screen coordinates: a window with Left 10 and Right 110 gets Width 100.
		AppAnalyse_API.GetWindowRect(childHwnd, RECT)
		TextAttributeWidth.Text = RECT.right_Renamed - RECT.left_Renamed
		TextAttributeHeigth.Text = RECT.bottom - RECT.top
		TextAttributeLeft.Text = RECT.left_Renamed
		TextAttributeTop.Text = RECT.top
		hWndRef = New System.Runtime.InteropServices.HandleRef(Me, New IntPtr(CInt(childHwnd)))
		' The length excludes the terminating null, hence the L + 1 buffer. For a 5-character
		' caption the buffer holds 6, WM_GETTEXT returns 5, and Left keeps those 5.
		L = AppAnalyse_API.SendMessage(hWndRef, AppAnalyse_API.WM_GETTEXTLENGTH, IntPtr.Zero, IntPtr.Zero).ToInt32()
		textBuffer = New System.Text.StringBuilder(L + 1)
		i = AppAnalyse_API.SendMessage(hWndRef, AppAnalyse_API.WM_GETTEXT, New IntPtr(L + 1), textBuffer).ToInt32()
		TextAttributeText.Text = Microsoft.VisualBasic.Left(textBuffer.ToString(), i)

		Parent_Renamed.appendChild(TextAttributeWidth)
		Parent_Renamed.appendChild(TextAttributeHeigth)
		Parent_Renamed.appendChild(TextAttributeLeft)
		Parent_Renamed.appendChild(TextAttributeTop)
		Parent_Renamed.appendChild(TextAttributeText)

		' Only the desktop call from Refresh omits parentHwnd, so the desktop becomes the tree's
		' root node.
		If IsNothing(parentHwnd) Then
			TreeView.Nodes.Add( , , "#" & childHwnd, "desktop")
		Else
			If TextAttributeText.Text = "" Then
				NodeText = "#" & ZCount
			Else
				NodeText = TextAttributeText.Text
			End If
			TreeView.Nodes.Add("#" & parentHwnd, ComctlLib.TreeRelationshipConstants.tvwChild, "#" & childHwnd, NodeText)
		End If

	End Function
End Class
