' Stand-in for the COM library ADODB (Microsoft ActiveX Data Objects), which exists on Windows only.
' It holds only the members the wizard calls (SchemaManager.GetODBCProcedureParameters); opening a
' connection reports that ADO is not available here.

Public Enum SchemaEnum
    adSchemaProcedureParameters = 26
End Enum

Public Enum ParameterDirectionEnum
    adParamUnknown = 0
    adParamInput = 1
    adParamReturnValue = 4
End Enum

Public Enum ObjectStateEnum
    adStateClosed = 0
End Enum

Public Class Connection
    Public ConnectionString As String
    Public ReadOnly State As ObjectStateEnum = ObjectStateEnum.adStateClosed

    Public Sub Open(ByVal connectionString As String)
        Throw New NotSupportedException("ADO (ADODB) is not available here: it is a Windows COM component.")
    End Sub

    Public Function OpenSchema(ByVal schema As SchemaEnum, ByVal restrictions As Object) As Recordset
        Throw New NotSupportedException("ADO (ADODB) is not available here: it is a Windows COM component.")
    End Function

    Public Sub Close()
    End Sub
End Class

Public Class Field
    Public Value As Object
End Class

Public Class Fields
    Default Public ReadOnly Property Item(ByVal name As String) As Field
        Get
            Throw New NotSupportedException("ADO (ADODB) is not available here: it is a Windows COM component.")
        End Get
    End Property
End Class

Public Class Recordset
    Public ReadOnly EOF As Boolean = True
    Public ReadOnly Fields As New Fields

    Public Sub MoveNext()
    End Sub
End Class
