Option Explicit On 
Option Strict On

Imports RalvoRix.Data
Imports RalvoRix.Exception
Imports RalvoRix.[Enum]

Namespace Common

#Region " T:RalvoRix.Common.CommonService "

''' <summary>
''' Shared helpers used across the library: turning "?" placeholders into numbered provider
''' parameters, mapping numeric type codes to DbType, wrapping caught exceptions into the library's
''' own exception objects, and the evaluation checks; every member is Shared.
''' </summary>
Public Class CommonService
#Region " | Fields | "
    'evaluation functionality
    '15 days is the default number of days
    Friend Shared Evaluation As Boolean = False
    ''' <summary>
    ''' Set to True by HasExpired, and by IsEvaluation when HasExpired reports expiry; nothing in
    ''' this class sets it back to False.
    ''' </summary>
    Public Shared Expired As Boolean = False
    ''' <summary>
    ''' Counts IsEvaluation calls while Evaluation is True and is changed only there; its value
    ''' decides on which calls the evaluation dialog is shown.
    ''' </summary>
    Friend Shared NumberOfTimesUsed As Integer = 0
#End Region


#Region " | Constructors | "

  ''' <summary>
  ''' Private, so the class cannot be instantiated and its members are reached through the type.
  ''' </summary>
  Private Sub New()
  End Sub

#End Region

#Region " | Methods | "


    '*******************************************************************************************
    Friend Shared Function ParameterizeSQL(ByVal sql As String, ByVal provider As EnumerationService.ProviderEnum) As String
        ' Replaces every "?" in order with a numbered named parameter, ":P" for Oracle and "@P"
        ' for any other provider, so parameters must be added to the command in the same order as
        ' the placeholders. Example: "WHERE A = ? AND B = ?" becomes "WHERE A = @P1 AND B = @P2";
        ' text with no "?" comes back unchanged.
        Dim paramCount As Integer = 0
        Dim sqlOut As String = Nothing
        Dim paramText As String
        Dim pattern As String
        If provider = EnumerationService.ProviderEnum.ORACLE Then
            pattern = ":P"
        Else
            pattern = "@P"
        End If
        Dim pos As Integer = sql.IndexOf("?")
        sqlOut = sql
        While pos > -1
            paramCount += 1
            paramText = pattern & paramCount.ToString
            sqlOut = sqlOut.Remove(pos, 1)
            sqlOut = sqlOut.Insert(pos, paramText)
            ' The search resumes just past the start of the inserted name; because that name holds
            ' no "?", the next match is the next original placeholder.
            pos = sqlOut.IndexOf("?", pos + 1)
        End While

        Return sqlOut
    End Function

    '*******************************************************************************************
    Friend Shared Function GetDataType(ByVal paramType As Long) As System.Data.DbType
        ' Maps a numeric type code to a DbType; several codes share a result, and any code not
        ' listed falls back to DbType.String, so an unexpected code never raises an error here.
        Dim dataType As System.Data.DbType

        Select Case paramType
            Case 129L
                dataType = DbType.String
            Case 6L
                dataType = DbType.Currency
            Case 7L
                dataType = DbType.Date
            Case 133L
                dataType = DbType.DateTime
            Case 134L
                dataType = DbType.DateTime
            Case 135L
                dataType = DbType.DateTime
            Case 5L
                dataType = DbType.Double
            Case 3L
                dataType = DbType.Int32
            Case 201L
                dataType = DbType.String
            Case 131L
                dataType = DbType.Decimal
            Case 4L
                dataType = DbType.Single
            Case 2L
                dataType = DbType.Int16
            Case 16L
                dataType = DbType.SByte
            Case 21L
                dataType = DbType.UInt64
            Case 14L
                dataType = DbType.Decimal
            Case 19L
                dataType = DbType.UInt32
            Case 18L
                dataType = DbType.UInt16
            Case 17L
                dataType = DbType.Byte
            Case 200L
                dataType = DbType.String
            Case 139L
                dataType = DbType.String
            Case 202L
                dataType = DbType.String
            Case 130L
                dataType = DbType.String
            Case Else
                dataType = DbType.String
        End Select
        Return dataType
    End Function

    '*******************************************************************************************
    Friend Shared Function BuildOledbException(ByVal exOledb As System.Data.OleDb.OleDbException, ByVal DBcommand As DBCommand, ByVal methodName As String) As DBExceptionService
        ' Copies the command's text and name along with the OLE DB error's message, source and
        ' stack trace, so the caller can tell which command failed; DBcommand must not be Nothing
        ' because it is read directly.
        Dim xgException As New DBExceptionService
        xgException.CommandText = DBcommand.CommandText
        xgException.CommandName = DBcommand.Name
        xgException.Message = exOledb.Message
        xgException.ErrorSource = exOledb.Source
        xgException.ErrorStack = exOledb.StackTrace
        xgException.MethodName = methodName
        ' Errors caught from the database are marked as not being rule violations, unlike those
        ' from BuildRuleException.
        xgException.RuleViolation = False
        Return xgException
    End Function

    '*******************************************************************************************
    Friend Shared Function BuildException(ByVal ex As System.Exception, ByVal DBcommand As DBCommand, ByVal methodName As String) As DBExceptionService
        ' Same as BuildOledbException but for any exception type; RuleViolation is not set here,
        ' so it keeps whatever DBExceptionService starts with.
        Dim xgException As New DBExceptionService
        xgException.CommandText = DBcommand.CommandText
        xgException.CommandName = DBcommand.Name
        xgException.Message = ex.Message
        xgException.ErrorSource = ex.Source
        xgException.ErrorStack = ex.StackTrace
        xgException.MethodName = methodName
        Return xgException
    End Function

    '*******************************************************************************************
    Friend Shared Function BuildException(ByVal ex As System.Exception, ByVal methodName As String) As ExceptionService
        ' Builds a plain ExceptionService with no command details, for errors outside database
        ' calls; the conversion and date helpers use this overload.
        Dim xgException As New ExceptionService
        xgException.Message = ex.Message
        xgException.ErrorSource = ex.Source
        xgException.ErrorStack = ex.StackTrace
        xgException.MethodName = methodName
        xgException.RuleViolation = False
        Return xgException
    End Function

    '*******************************************************************************************
    Friend Shared Function BuildOledbException(ByVal exOledb As System.Data.OleDb.OleDbException, ByVal methodName As String) As DBExceptionService
        ' Overload for OLE DB errors raised where no DBCommand is at hand, so only the error
        ' details and method name are recorded.
        Dim xgException As New DBExceptionService
        xgException.Message = exOledb.Message
        xgException.ErrorSource = exOledb.Source
        xgException.ErrorStack = exOledb.StackTrace
        xgException.MethodName = methodName
        xgException.RuleViolation = False
        Return xgException
    End Function

   '*******************************************************************************************
    Friend Shared Function BuildRuleException(ByVal number As Integer, ByVal message As String, ByVal source As String, ByVal methodName As String) As ExceptionService
        ' Builds the exception from the caller's own number, message and source rather than from a
        ' caught exception, and flags it with RuleViolation True.
        Dim xgException As New ExceptionService
        xgException.Message = message
        xgException.ErrorSource = source
        xgException.ErrorNumber = number
        xgException.MethodName = methodName
        xgException.RuleViolation = True
        Return xgException
    End Function

    '*******************************************************************************************
    Public Shared Function IsEvaluation() As Boolean
        ' Returns False and does nothing else unless Evaluation is True; otherwise it counts every
        ' call and, on some calls, checks expiry and shows sealObj. Trace from a count of 0: the
        ' first call shows nothing and leaves 1; the second sees 1, shows the dialog and leaves 3;
        ' later calls see 3, 4 and so on, showing it again whenever the count is a nonzero
        ' multiple of 25, that is on the 25th call, the 50th, and so on.
        Dim sealObj As Common.Evaluation
        If CommonService.Evaluation Then
            sealObj = New Common.Evaluation
            If CommonService.NumberOfTimesUsed = 1 Then
                ' Raising the count here as well as below skips the value 2, which keeps later
                ' counts equal to the call number.
                CommonService.NumberOfTimesUsed += 1
                If CommonService.HasExpired Then
                    CommonService.Expired = True
                End If
                sealObj.ShowDialog()
            Else
                If (CommonService.NumberOfTimesUsed Mod 25) = 0 AndAlso CommonService.NumberOfTimesUsed <> 0 Then
                    If CommonService.HasExpired Then
                        CommonService.Expired = True
                    End If
                    sealObj.ShowDialog()
                End If

            End If
            CommonService.NumberOfTimesUsed += 1
            Return True
        Else
            Return False
        End If
    End Function

    '*******************************************************************************************
    Public Shared Function HasExpired() As Boolean
        ' Opens the RALSALIN subkey under SOFTWARE through RegistryService and, if found, reads
        ' the start and last dates stored under "SPI"; otherwise it tries ITE and reads under
        ' "ITE". Errors gathered in myExceptions are not passed on to the caller.
        Try

            Dim myExceptions As New ExceptionCollection
            Dim RegKey As Object = RegistryService.OpenLocalMachineSubKey("SOFTWARE", "RALSALIN", myExceptions)
            If RegKey Is Nothing Then
                RegKey = RegistryService.OpenLocalMachineSubKey("SOFTWARE", "ITE", myExceptions)
                If RegKey Is Nothing Then
                    ' With neither key found, the keys are created and the call reports not
                    ' expired.
                    RegistryService.CreateRalvoRixKeys(myExceptions)
                    Return False
                Else
                    Dim startDate As Date = RegistryService.GetRalvoRixStartDate("ITE", myExceptions)
                    Dim lastDate As Date = RegistryService.GetRalvoRixLastDate("ITE", myExceptions)
                    ' A stored last date later than today counts as expired at once, whatever the
                    ' start date.
                    If lastDate > Date.Today Then
                        CommonService.Expired = True
                        Return True
                    End If
                    Dim totalDays As Double = DateTimeService.DiffDays(startDate, Date.Today, myExceptions)
                    ' Expiry needs strictly more than 15 days: a start exactly 15 days before
                    ' today gives 15 and is not expired, 16 days gives 16 and is. Since Date.Today
                    ' is midnight, a start 16 days back at 06:00 gives 15.75, which already counts
                    ' as expired.
                    If totalDays > 15 Then
                        CommonService.Expired = True
                        Return True
                    End If

                End If

                Return False
            Else
                Dim startDate As Date = RegistryService.GetRalvoRixStartDate("SPI", myExceptions)


                Dim lastDate As Date = RegistryService.GetRalvoRixLastDate("SPI", myExceptions)
                ' Same two checks as the ITE branch, on the dates read under "SPI".
                If lastDate > Date.Today Then
                    CommonService.Expired = True
                    Return True
                End If
                Dim totalDays As Double = DateTimeService.DiffDays(startDate, Date.Today, myExceptions)
                If totalDays > 15 Then
                    CommonService.Expired = True
                    Return True
                End If

            End If
            Return False
        Catch ex As System.Exception
            ' Any exception is swallowed and reported as not expired.
            Return False
        End Try

    End Function

    '*******************************************************************************************
    Friend Shared Function CreateGUID() As System.Guid
        ' A new random GUID on each call; the two methods below return the same kind of value as
        ' text and as its 16 bytes.
        Return Guid.NewGuid
    End Function

    '*******************************************************************************************
    Friend Shared Function CreateGUIDAsString() As String
        Return Guid.NewGuid.ToString
    End Function

    '*******************************************************************************************
    Friend Shared Function CreateGUIDAsByteArray() As Byte()
        Return Guid.NewGuid.ToByteArray
    End Function

#End Region

End Class
#End Region

End Namespace
