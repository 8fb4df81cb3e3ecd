' Stand-in for the MSXML COM library, which has no Linux build: DOMDocument and its nodes over System.Xml.
Namespace MSXML
	Public Interface IXMLDOMNode
		Function appendChild(ByVal newChild As IXMLDOMNode) As IXMLDOMNode
	End Interface

	Public Interface IXMLDOMElement
		Inherits IXMLDOMNode
		Property text() As String
	End Interface

	Public Class DOMNode
		Implements IXMLDOMElement
		Friend ReadOnly Node As System.Xml.XmlNode

		Friend Sub New(ByVal Node As System.Xml.XmlNode)
			Me.Node = Node
		End Sub

		Public Function appendChild(ByVal newChild As IXMLDOMNode) As IXMLDOMNode Implements IXMLDOMNode.appendChild
			Node.AppendChild(CType(newChild, DOMNode).Node)
			Return newChild
		End Function

		Public Property text() As String Implements IXMLDOMElement.text
			Get
				Return Node.InnerText
			End Get
			Set(ByVal Value As String)
				Node.InnerText = Value
			End Set
		End Property

		' The node and all it holds, as XML text.
		Public ReadOnly Property xml() As String
			Get
				Return Node.OuterXml
			End Get
		End Property
	End Class

	Public Class DOMDocument
		Inherits DOMNode

		Public Sub New()
			MyBase.New(New System.Xml.XmlDocument)
		End Sub

		Public Function createElement(ByVal tagName As String) As IXMLDOMElement
			Return New DOMNode(CType(Node, System.Xml.XmlDocument).CreateElement(tagName))
		End Function
	End Class
End Namespace
