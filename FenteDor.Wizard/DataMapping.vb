' Plain data holders for XML serialization: table and relation links held as column objects or as
' name strings, plus per-role read, add, update and delete flags written as attributes.
' TableManager and TableClass share the root name "Table", and both relation classes share
' "Relation", so the serializer type chosen decides which class a document loads into.
Imports System.Xml.Serialization

<Serializable()> _
<XmlRoot("Table")> _
Public Class TableManager
    Public TableName As String
End Class

<Serializable()> _
<XmlRoot("Relation")> _
Public Class RelationManager
    Public ParentColumn As ColumnManager
    Public ChildColumn As ColumnManager
End Class

<Serializable()> _
<XmlRoot("Role")> _
Public Class RoleManager
    <XmlAttribute()> _
    Public RoleName As String
    <XmlAttribute()> _
    Public AllowRead As Boolean
    <XmlAttribute()> _
    Public AllowAdd As Boolean
    <XmlAttribute()> _
    Public AllowUpdate As Boolean
    <XmlAttribute()> _
    Public AllowDelete As Boolean
End Class

<Serializable()> _
<XmlRoot("Relation")> _
Public Class RelationClass
    Public ParentTable As String
    Public ChildTable As String
    Public ParentColumn As String
    Public ChildColumn As String
End Class
