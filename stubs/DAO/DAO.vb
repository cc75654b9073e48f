' Stand-in for the COM library DAO (Data Access Objects for Access files), which exists on Windows only.
' It holds only the members the wizard calls (SchemaManager.GetAccessProcedureParameters); opening a
' database reports that DAO is not available here.

Public Enum DataTypeEnum
    dbBoolean = 1
    dbByte = 2
    dbInteger = 3
    dbLong = 4
    dbCurrency = 5
    dbSingle = 6
    dbDouble = 7
    dbDate = 8
    dbBinary = 9
    dbText = 10
    dbLongBinary = 11
    dbMemo = 12
    dbGUID = 15
    dbBigInt = 16
    dbVarBinary = 17
    dbChar = 18
    dbNumeric = 19
    dbDecimal = 20
    dbFloat = 21
    dbTime = 22
    dbTimeStamp = 23
End Enum

Public Class Parameter
    Public Name As String
    Public Type As Short
    Public Direction As Integer
End Class

Public Class QueryDef
    Public ReadOnly Parameters As New System.Collections.Generic.List(Of Parameter)
End Class

Public Class Database
    Public ReadOnly Property QueryDefs(ByVal name As String) As QueryDef
        Get
            Return Nothing
        End Get
    End Property

    Public Sub Close()
    End Sub
End Class

Public Class Workspace
    Public Function OpenDatabase(ByVal name As String, ByVal options As Object, ByVal [readOnly] As Object, ByVal connect As Object) As Database
        Throw New NotSupportedException("DAO is not available here: it is a Windows COM component.")
    End Function
End Class

Public Class DBEngineClass
    Public ReadOnly Property Workspaces(ByVal index As Integer) As Workspace
        Get
            Return New Workspace
        End Get
    End Property
End Class
