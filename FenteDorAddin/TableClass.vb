' Describes one table for XML serialization: a name, plus Columns and Constraints lists written as
' wrapped Column and Constraint items.
Imports System.Xml.Serialization

<Serializable(), XmlRoot("Table")> _
Public Class TableClass

	Public TableName As String

	<XmlArray("Columns"), XmlArrayItem("Column")> _
	Public Columns As List(Of ColumnClass)

	<XmlArray("Constraints"), XmlArrayItem("Constraint")> _
	Public Constraints As List(Of ConstraintClass)

	''' <summary>
	''' Both lists start empty, so callers can add items without first checking for Nothing.
	''' </summary>
	Public Sub New()
		Me.Columns = New List(Of ColumnClass)
		Constraints = New List(Of ConstraintClass)
	End Sub

End Class
