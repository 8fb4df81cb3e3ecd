Imports System.Windows.Forms
Imports Xunit

' Under Mono without a window manager, the X server holds a form's window at its ClientSize, and the form's
' Handle is an untitled client window inside the titled one.
Public Class AppAnalyseTests
	''' <summary>
	''' Checks that the control's first child is a TreeView with one root, "desktop", then parses
	''' the control's XmlObject text so callers can query it by XPath; the function name serves as
	''' the result variable.
	''' </summary>
	Private Shared Function Scan(ByVal control As Remote.AppAnalyse) As Xml.XmlDocument
		Dim tree As TreeView = control.Controls(0)
		Assert.Equal("desktop", Assert.Single(tree.Nodes).Text)
		Scan = New Xml.XmlDocument
		Scan.LoadXml(control.XmlObject.xml)
	End Function

	<Fact> Public Sub ListsAFormShownBeforeTheControlIsCreated()
		Using form As New Form With {.Text = "AppAnalyse test form"}
			form.Show()
			Application.DoEvents()
			' The control is made through CreateObject after the form is already shown, and no
			' Refresh is called before Scan.
			Dim control As Remote.AppAnalyse = CreateObject("AppAnalyse_NET.AppAnalyse")
			Dim xml As Xml.XmlDocument = Scan(control)
			' The root element holds the primary screen's size; the queries must match the element
			' name Heigth as spelled.
			Assert.Equal(Screen.PrimaryScreen.Bounds.Width & "," & Screen.PrimaryScreen.Bounds.Height, xml.SelectSingleNode("/window/Width").InnerText & "," & xml.SelectSingleNode("/window/Heigth").InnerText)
			Dim window As Xml.XmlNode = xml.SelectSingleNode("/window/window[Text='AppAnalyse test form']")
			' The listed size equals ClientSize because, as noted above, the X server holds the
			' window at that size.
			Assert.Equal(form.ClientSize.Width & "," & form.ClientSize.Height, window("Width").InnerText & "," & window("Heigth").InnerText)
			' Tree nodes are keyed "#" plus the window handle, so the form's Handle finds its
			' untitled client node.
			Dim client As TreeNode = CType(control.Controls(0), TreeView).Nodes.Find("#" & form.Handle.ToString(), True).Single()
			Assert.Equal("#1", client.Text)
			Assert.Equal("AppAnalyse test form", client.Parent.Text)
			Assert.Equal("desktop", client.Parent.Parent.Text)
			' Each "#" node under desktop is numbered by its position, so Index 0 reads "#1".
			Assert.All(client.Parent.Parent.Nodes.Cast(Of TreeNode).Where(Function(n) n.Text.StartsWith("#")), Sub(n) Assert.Equal("#" & (n.Index + 1), n.Text))
		End Using
	End Sub

	<Fact> Public Sub RefreshListsTheWindowsOfNow()
		Dim control As New Remote.AppAnalyse
		Dim key As String
		Using form As New Form With {.Text = "AppAnalyse refreshed form"}
			form.Show()
			Application.DoEvents()
			key = "#" & form.Handle.ToString()
			control.Refresh()
			Assert.NotNull(Scan(control).SelectSingleNode("/window/window[Text='AppAnalyse refreshed form']"))
			Assert.Equal("AppAnalyse refreshed form", CType(control.Controls(0), TreeView).Nodes.Find(key, True).Single().Parent.Text)
		End Using
		' Lets pending messages run after the form is disposed, before the second Refresh.
		Application.DoEvents()
		control.Refresh()
		Assert.Null(Scan(control).SelectSingleNode("/window/window[Text='AppAnalyse refreshed form']"))
		Assert.Empty(CType(control.Controls(0), TreeView).Nodes.Find(key, True))
	End Sub

	<Fact> Public Sub TreeFillsTheControlWhenResized()
		Dim control As New Remote.AppAnalyse
		control.Size = New Drawing.Size(400, 300)
		Assert.Equal(control.Size, control.Controls(0).Size)
	End Sub
End Class
