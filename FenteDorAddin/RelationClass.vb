' Records one parent-to-child column link between two named tables, serialized as an XML Relation
' element.
Imports System.Xml.Serialization

<Serializable(), XmlRoot("Relation")> _
Public Class RelationClass

	Public ParentTable As String
	Public ChildTable As String
	Public ParentColumn As String
	Public ChildColumn As String

	Public Sub New()
	End Sub

End Class
