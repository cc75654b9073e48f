' Holds one database column definition for XML serialization under the element name Column, with
' each public field written as its own child element.
Imports System.Xml.Serialization
<Serializable(), XmlRoot("Column")> _
Public Class ColumnClass
    Public ColumnName As String                 'データベース項目
    Public DataType As String                   '型
    Public Nullable As Boolean                  'NULL許可・不許可
    Public Size As Integer                      'サイズ
    Public IsPrimaryKey As Boolean              '主キー
    Public IsAutoNumber As Boolean              '自動振番
    Public Increment As Integer                 '増分

End Class
