' Serializable descriptions of a wizard data source: a table with its columns and constraints, a
' search screen with its mappings, and a role data source that nests a solution with four named
' projects. XmlArray and XmlArrayItem wrap list entries, so columns serialize as
' <Columns><Column>…</Column></Columns>.
Imports System.Xml
Imports System.Xml.Serialization

<Serializable()> _
<XmlRoot("Table")> _
Public Class TableClass
    Public TableName As String
    <XmlArray("Columns")> _
    <XmlArrayItem("Column")> _
    Public Columns As New List(Of ColumnClass)
    <XmlArray("Constraints")> _
    <XmlArrayItem("Constraint")> _
Public Constraints As New List(Of ConstraintClass)
End Class



<XmlRoot("SearchScreen")> _
Public Class SearchClassManager
    <XmlAttribute()> _
Public ClassName As String
    <XmlAttribute()> _
Public PLNamespace As String
    <XmlArray("Mappings")> _
    <XmlArrayItem("Mapping")> _
Public PLMappingList As List(Of PLMappingManager)
End Class

<Serializable()> _
<XmlRoot("RoleDataSource")> _
Public Class RoleClassManager
    Public Name As String
    Public DateCreated As DateTime
    Public Author As String
    Public Description As String
    Public DLClass As New DLLoginClassManager
    Public Solution As New SolutionClassManager
End Class

<Serializable()> _
Public Class ProjectClassManager
    <XmlAttribute()> _
Public Name As String
    <XmlAttribute()> _
Public Type As String
End Class

<Serializable()> _
<XmlRoot("Solution")> _
Public Class SolutionClassManager
    <XmlAttribute()> _
Public Name As String
    <XmlAttribute()> _
Public Language As String
    Public BLProject As New ProjectClassManager
    Public DLProject As New ProjectClassManager
    Public WinProject As New ProjectClassManager
    Public WebProject As New ProjectClassManager
End Class
