' Empty type with no members; table constraint lists hold it.
Imports System.Xml.Serialization

Public Class ConstraintClass
End Class
