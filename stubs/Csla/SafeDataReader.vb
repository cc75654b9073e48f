' Stand-in for CSLA .NET's Csla.Data.SafeDataReader: reads a data reader's columns by name or
' position and gives a database null as "", 0, DateTime.MinValue or False (written from its callers
' in VBNorthwindWinDemo and in the code the add-in's templates generate).
Namespace Data

  Public Class SafeDataReader
    Implements IDisposable

    Private mDataReader As System.Data.IDataReader

    Public Sub New(ByVal dataReader As System.Data.IDataReader)
      mDataReader = dataReader
    End Sub

    Public Function Read() As Boolean
      Return mDataReader.Read()
    End Function

    Public Function GetString(ByVal name As String) As String
      Return GetString(mDataReader.GetOrdinal(name))
    End Function

    Public Function GetString(ByVal i As Integer) As String
      If mDataReader.IsDBNull(i) Then Return String.Empty
      ' Any column type goes through Convert.ToString in this stub, whereas CSLA's SafeDataReader
      ' calls the reader's own GetString, which needs a string column.
      Return Convert.ToString(mDataReader.GetValue(i))
    End Function

    Public Function GetInt32(ByVal name As String) As Integer
      Dim i As Integer = mDataReader.GetOrdinal(name)
      If mDataReader.IsDBNull(i) Then Return 0
      Return Convert.ToInt32(mDataReader.GetValue(i))
    End Function

    Public Function GetInt16(ByVal name As String) As Short
      Dim i As Integer = mDataReader.GetOrdinal(name)
      If mDataReader.IsDBNull(i) Then Return 0
      Return Convert.ToInt16(mDataReader.GetValue(i))
    End Function

    Public Function GetDecimal(ByVal name As String) As Decimal
      Dim i As Integer = mDataReader.GetOrdinal(name)
      If mDataReader.IsDBNull(i) Then Return 0
      Return Convert.ToDecimal(mDataReader.GetValue(i))
    End Function

    Public Function GetDateTime(ByVal name As String) As DateTime
      Dim i As Integer = mDataReader.GetOrdinal(name)
      If mDataReader.IsDBNull(i) Then Return DateTime.MinValue
      Return Convert.ToDateTime(mDataReader.GetValue(i))
    End Function

    Public Function GetBoolean(ByVal name As String) As Boolean
      Dim i As Integer = mDataReader.GetOrdinal(name)
      If mDataReader.IsDBNull(i) Then Return False
      Return Convert.ToBoolean(mDataReader.GetValue(i))
    End Function

    Public Function GetFloat(ByVal name As String) As Single
      Dim i As Integer = mDataReader.GetOrdinal(name)
      If mDataReader.IsDBNull(i) Then Return 0
      Return Convert.ToSingle(mDataReader.GetValue(i))
    End Function

    ' Other column types are read as they are; a database null stays DBNull.
    Public Function GetValue(ByVal i As Integer) As Object
      ' CSLA's SafeDataReader gives Nothing here for a database null instead.
      Return mDataReader.GetValue(i)
    End Function

    Public Function GetOrdinal(ByVal name As String) As Integer
      Return mDataReader.GetOrdinal(name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
      mDataReader.Dispose()
    End Sub

  End Class

End Namespace
