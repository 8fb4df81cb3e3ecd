' Stand-in for the COMCTL TreeView ActiveX control, which Mono cannot host: Windows Forms' own TreeView
' with the members the control calls.
Namespace ComctlLib
	Public Enum TreeRelationshipConstants
		tvwChild = 4
	End Enum

	Public Class Nodes
		Private ReadOnly Items As System.Windows.Forms.TreeNodeCollection

		Friend Sub New(ByVal Items As System.Windows.Forms.TreeNodeCollection)
			Me.Items = Items
		End Sub

		Public Sub Clear()
			Items.Clear()
		End Sub

		' No Relative adds a root node; else tvwChild, the one relationship called, adds a child of the node keyed Relative.
		Public Function Add(Optional ByVal Relative As Object = Nothing, Optional ByVal Relationship As Object = Nothing, Optional ByVal Key As Object = Nothing, Optional ByVal Text As Object = Nothing) As System.Windows.Forms.TreeNode
			If Relative Is Nothing Then Return Items.Add(CStr(Key), CStr(Text))
			Return Items.Find(CStr(Relative), True)(0).Nodes.Add(CStr(Key), CStr(Text))
		End Function
	End Class
End Namespace

Namespace AxComctlLib
	Public Class AxTreeView
		Inherits System.Windows.Forms.TreeView
		Implements System.ComponentModel.ISupportInitialize

		Public OcxState As System.Windows.Forms.AxHost.State

		Public Shadows ReadOnly Property Nodes() As ComctlLib.Nodes
			Get
				Return New ComctlLib.Nodes(MyBase.Nodes)
			End Get
		End Property

		Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
		End Sub

		Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
		End Sub
	End Class
End Namespace
