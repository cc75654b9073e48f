' Checks strings, numbers, dates and database rule values through Shared functions that return a
' Boolean, or a normalized string for ZIP codes, instead of throwing. Every function takes an
' ExceptionCollection owned by the caller. When a framework call inside throws, the catch block
' builds an entry with CommonService.BuildException, adds it to that collection, and returns False
' or Nothing. The two ValidateRule overloads dispatch on a DBRule's RuleType and reuse IsDate,
' IsNumeric and IsEmail. Whenever a check fails they add a rule exception with code 1000 through
' CommonService.BuildRuleException. The class cannot be instantiated, and its shared constructor
' calls CommonService.IsEvaluation before any member runs.
Imports System
Imports RalvoRix.Exception
Imports RalvoRix.[Enum].EnumerationService
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports RalvoRix.Data
Imports System.Text

Namespace Common

''' <summary>
''' Holds only Shared members, so callers never need an instance; the Private constructor below
''' keeps one from being created outside the class.
''' </summary>
Public Class ValidationService
    Inherits MarshalByRefObject


#Region "      Construction           "
    ''' <summary>
    ''' Runs once, before the first use of any Shared member, so CommonService.IsEvaluation is
    ''' called before any validation in this class executes.
    ''' </summary>
    Shared Sub New()
        CommonService.IsEvaluation()

    End Sub

    ''' <summary>
    ''' Private so no code outside this class can construct it; every caller goes through the Shared
    ''' functions.
    ''' </summary>
    Private Sub New()

    End Sub
#End Region

#Region "      MaxLenght         "
    ''' <summary>
    ''' Returns True when the string has at least one character and no more than maxLength
    ''' characters. Nothing and the empty string both return False whatever the limit, so
    ''' IsMaxLength("", 10, ex) is False, while IsMaxLength("abc", 3, ex) is True because 3 &lt;= 3.
    ''' A negative maxLength makes every string fail.
    ''' </summary>
    Public Shared Function IsMaxLength(ByVal stringValue As String, ByVal maxLength As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try
            ' OrElse tests Is Nothing first, so Length is never read on a null reference.
            If stringValue Is Nothing OrElse stringValue = String.Empty Then
                Return False
            End If

            Return stringValue.Length <= maxLength

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function
#End Region

#Region "      MinLength         "
    ''' <summary>
    ''' Mirror of IsMaxLength using &gt;=: IsMinLength("abcd", 3, ex) is True since 4 &gt;= 3. Empty
    ''' or Nothing input fails even when minLength is 0 or negative, so an empty value never
    ''' satisfies a minimum.
    ''' </summary>
    Public Shared Function IsMinLength(ByVal stringValue As String, ByVal minLength As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try
            If stringValue Is Nothing OrElse stringValue = String.Empty Then
                Return False
            End If

            Return stringValue.Length >= minLength

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function
#End Region

#Region "      IsCurrency         "
    ''' <summary>
    ''' Decides only whether the text parses as a Decimal under NumberStyles.Currency with the
    ''' current thread culture; the parsed value is discarded. Under an en-US culture "$1,234.50"
    ''' and "($5.00)" both parse, while "12abc" throws a FormatException that the catch records.
    ''' </summary>
    Public Shared Function IsCurrency(ByVal currencyValue As String, ByVal exceptions As ExceptionCollection) As Boolean
        Try
            Dim decimalValue As Decimal

            ' VB compares Nothing equal to String.Empty, so a Nothing argument returns False here
            ' before Trim could throw.
            If currencyValue = String.Empty Then
                Return False
            End If

            ' Trimming first lets whitespace-only input be rejected by the next test without
            ' reaching the parser.
            currencyValue = currencyValue.Trim()

            If currencyValue = String.Empty Then
                Return False
            End If

            ' A value past Decimal's range also throws and ends in the catch, so a failed parse
            ' both returns False and leaves an entry in exceptions.
            decimalValue = Decimal.Parse(currencyValue, NumberStyles.Currency)
            Return True
        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False

        End Try
    End Function
#End Region

#Region "      IsDate         "
    ''' <summary>
    ''' Accepts any text that DateTime.Parse understands under the current culture; only
    ''' parseability is checked. The same digits can parse in one culture and fail in another, for
    ''' example a day above 12 in the month position.
    ''' </summary>
    Public Shared Function IsDate(ByVal dateValue As String, ByVal exceptions As ExceptionCollection) As Boolean
        Try
            Dim dateValue1 As DateTime

            ' Nothing equals String.Empty in VB comparisons, so null input returns False without
            ' adding an exception.
            If dateValue = String.Empty Then
                Return False
            End If

            dateValue = dateValue.Trim()

            If dateValue = String.Empty Then
                Return False
            End If

            ' A FormatException here is recorded by the catch. The parsed value is not returned,
            ' so a caller that needs the date must parse again.
            dateValue1 = DateTime.Parse(dateValue, CultureInfo.CurrentCulture)

            Return True

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False

        End Try

    End Function
#End Region

#Region "      IsInRange          "

    ''' <summary>
    ''' Inclusive range test; the parameter order is value, max, min. IsInRange(5D, 10D, 1D, ex) is
    ''' True, IsInRange(10D, 10D, 1D, ex) is True on the boundary, and IsInRange(11D, 10D, 1D, ex)
    ''' is False. If min is greater than max, no value can pass.
    ''' </summary>
    Public Shared Function IsInRange(ByVal inValue As Decimal, ByVal maxValue As Decimal, ByVal minValue As Decimal, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            ' Both bounds at zero is treated as an unset range and fails, so IsInRange(0D, 0D, 0D,
            ' ex) returns False even though 0 lies between the bounds. A range with only one zero
            ' bound, such as -5 to 0, is tested normally.
            If maxValue = 0 AndAlso minValue = 0 Then
                Return False
            End If

            If inValue > maxValue OrElse inValue < minValue Then
                Return False
            End If

            Return True

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Double version of the same rules. A NaN value compares False against both bounds, so the
    ''' rejection test below does not fire and the result is True; a NaN bound likewise lets every
    ''' value through on that side.
    ''' </summary>
    Public Shared Function IsInRange(ByVal inValue As Double, ByVal maxValue As Double, ByVal minValue As Double, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            If maxValue = 0 AndAlso minValue = 0 Then
                Return False
            End If

            If inValue > maxValue OrElse inValue < minValue Then
                Return False
            End If

            Return True

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Integer version with the same zero-bounds rule and inclusive ends: IsInRange(0, 100, 0, ex)
    ''' is True, while IsInRange(0, 0, 0, ex) is False.
    ''' </summary>
    Public Shared Function IsInRange(ByVal inValue As Integer, ByVal maxValue As Integer, ByVal minValue As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            If maxValue = 0 AndAlso minValue = 0 Then
                Return False
            End If

            If inValue > maxValue OrElse inValue < minValue Then
                Return False
            End If

            Return True

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Single version with the same rules; as with Double, a NaN value compares False to both
    ''' bounds and so passes.
    ''' </summary>
    Public Shared Function IsInRange(ByVal inValue As Single, ByVal maxValue As Single, ByVal minValue As Single, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            If maxValue = 0 AndAlso minValue = 0 Then
                Return False
            End If

            If inValue > maxValue OrElse inValue < minValue Then
                Return False
            End If

            Return True

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try

    End Function

    ''' <summary>
    ''' DateTime version has no zero-bounds shortcut, so passing DateTime.MinValue for both bounds
    ''' accepts only DateTime.MinValue itself. Bounds are inclusive and are compared by ticks, so
    ''' the Kind of each value is ignored.
    ''' </summary>
    Public Shared Function IsInRange(ByVal inValue As DateTime, ByVal maxValue As DateTime, ByVal minValue As DateTime, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            If inValue > maxValue OrElse inValue < minValue Then
                Return False
            End If

            Return True

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try

    End Function

#End Region

#Region "      ValidateEmail      "
    Public Shared Function IsEmail(ByVal emailAddress As String, ByVal exceptions As ExceptionCollection) As Boolean
        Try
            Return Regex.IsMatch(emailAddress, "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$")

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function
#End Region

#Region "      IsMath         "
    ''' <summary>
    ''' Runs a caller-supplied pattern against the string with default options. IsMatch succeeds if
    ''' the pattern matches anywhere unless it is anchored, so IsMatch("ab12", "\d", ex) is True. A
    ''' null string or pattern, or an invalid pattern such as "(", throws an ArgumentException that
    ''' is recorded.
    ''' </summary>
    Public Shared Function IsMatch(ByVal stringValue As String, ByVal pattern As String, ByVal exceptions As ExceptionCollection) As Boolean
        Try
            Return Regex.IsMatch(stringValue, pattern)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function
#End Region

#Region "      IsLeapYear         "
    ''' <summary>
    ''' Defers to DateTime.IsLeapYear: 400 is a leap year, 100 is not, and 4 is. Years outside 1 to
    ''' 9999 throw ArgumentOutOfRangeException, which is recorded, and the result is False.
    ''' </summary>
    Public Shared Function IsLeapYear(ByVal year As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try
            Return DateTime.IsLeapYear(year)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function
#End Region


#Region "      ValidateRule         "
    ''' <summary>
    ''' Friend overload used when the column name is known; it puts that name into most failure
    ''' messages. Each handled rule either returns True, or adds a rule exception with code 1000 and
    ''' the strings "DataService" and "ValidateRule" and then returns False. Anything thrown inside
    ''' ends in the outer catch. Compared with the public overload, it parses limits from their
    ''' string form and also handles string values for MaxValue and MinValue.
    ''' </summary>
    Friend Shared Function ValidateRule(ByVal Rule As DBRule, ByVal ColumnName As String, ByVal Value As Object, ByVal exceptions As ExceptionCollection) As Boolean
        Try
            ' Prefixed to the specific reason in each failure, giving for example "The data
            ' provided for the Price column is not valid. The data must be a numeric."
            Dim message As String = "The data provided for the " & ColumnName & " column is not valid. "
            Dim result As Boolean = True

            ' Rule must not be Nothing; reading RuleType on a null rule throws and ends in the
            ' outer catch.
            Select Case Rule.RuleType
                Case DBRuleEnum.CustomRule
                    ' For a custom rule, Rule.Value carries the validator object rather than a
                    ' limit. ValidateField receives the same collection, so after a failure the
                    ' caller may see the validator's own entries followed by the generic message.
                    If TypeOf Rule.Value Is IDBRule Then
                        Dim customRule As IDBRule

                        customRule = CType(Rule.Value, IDBRule)
                        result = customRule.ValidateField(Value, exceptions)

                        If result Then
                            Return True
                        Else
                            Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message, "DataService", "ValidateRule")
                            exceptions.Add(exception)
                            Return False
                        End If
                    Else
                        ' A custom rule whose Value does not implement IDBRule, including a Value
                        ' of Nothing, fails rather than being skipped.
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, "The object provided is not of type IDBrule", "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If
                Case DBRuleEnum.IsDate
                    ' Value.ToString throws for Nothing, which the outer catch records. When
                    ' IsDate cannot parse, it has already added its own exception, so a bad date
                    ' leaves two entries: the parse error and this rule message.
                    result = ValidationService.IsDate(Value.ToString, exceptions)
                    If result = True Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The data must a date format.", "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.IsNumeric
                    ' IsNumeric accepts digits only, so "-5", "1.5" and a boxed Double such as 2.5
                    ' fail. An empty string passes because IsNumeric's loop never runs.
                    result = ValidationService.IsNumeric(Value, exceptions)
                    If result = True Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The data must be a numeric.", "DataService", "ValidateRule")
                        exceptions.Add(exception)

                        Return False
                    End If
                Case DBRuleEnum.IsEmail
                    ' A non-matching address adds only this rule message; IsEmail adds an entry of
                    ' its own only when it throws.
                    result = ValidationService.IsEmail(Value.ToString, exceptions)
                    If result = True Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The data must be an email format.", "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.IsNotNull
                    ' Only DBNull counts as null here; a Nothing reference is not DBNull and
                    ' passes, and so does an empty string. result is True when the value is
                    ' missing, so the test below is inverted.
                    result = TypeOf Value Is DBNull

                    If result = False Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The data cannot be null.", "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.MaxLength
                    ' An absent limit disables the check; each limit-based rule below starts with
                    ' the same test.
                    If Rule.Value Is Nothing Then
                        Return True
                    End If

                    ' The limit is parsed from its string form, so both an Integer 50 and the
                    ' string "50" work. A non-numeric limit throws FormatException into the outer
                    ' catch. Length is taken from the value's ToString, so a Decimal 12.50 counts
                    ' as five characters.
                    result = Value.ToString.Length <= Integer.Parse(Rule.Value.ToString)

                    If result Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The length cannot be greater than " & Rule.Value.ToString, "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.MinLength
                    If Rule.Value Is Nothing Then
                        Return True
                    End If

                    ' Same parsing as MaxLength with the comparison reversed; with a limit of 3,
                    ' "ab" fails and "abc" passes.
                    result = Value.ToString.Length >= Integer.Parse(Rule.Value.ToString)

                    If result Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The length cannot be less than " & Rule.Value.ToString, "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.MaxValue
                    If Rule.Value Is Nothing Then
                        Return True
                    End If

                    ' The branch is chosen by the runtime type of Value. The limit is parsed when
                    ' it is stored as a string and converted with CType otherwise. A value of a
                    ' type not listed here, such as Long or Short, leaves result at True, and the
                    ' rule passes.
                    If TypeOf Value Is Int32 Then
                        If TypeOf Rule.Value Is String Then
                            Dim value1 As String
                            value1 = CType(Rule.Value, String)

                            ' Integer.Parse on the limit means a limit such as "10.5" throws
                            ' FormatException into the outer catch instead of failing the rule
                            ' with a rule message.
                            result = CType(Value, Integer) <= Integer.Parse(value1)
                        Else
                            result = CType(Value, Integer) <= CType(Rule.Value, Integer)
                        End If
                    ElseIf TypeOf Value Is Decimal Then
                        If TypeOf Rule.Value Is String Then
                            Dim value1 As String
                            value1 = CType(Rule.Value, String)

                            result = CType(Value, Decimal) <= Decimal.Parse(value1)
                        Else
                            result = CType(Value, Decimal) <= CType(Rule.Value, Decimal)
                        End If
                    ElseIf TypeOf Value Is Double Then
                        If TypeOf Rule.Value Is String Then
                            Dim value1 As String
                            value1 = CType(Rule.Value, String)

                            result = CType(Value, Double) <= Double.Parse(value1)
                        Else
                            result = CType(Value, Double) <= CType(Rule.Value, Double)
                        End If
                    ElseIf TypeOf Value Is Single Then
                        If TypeOf Rule.Value Is String Then
                            Dim value1 As String
                            value1 = CType(Rule.Value, String)

                            result = CType(Value, Single) <= Single.Parse(value1)
                        Else
                            result = CType(Value, Single) <= CType(Rule.Value, Single)
                        End If
                    ElseIf TypeOf Value Is String Then
                        Dim value1 As String
                        value1 = CType(Value, String)

                        If TypeOf Rule.Value Is String Then
                            Dim value2 As String
                            value2 = CType(Rule.Value, String)

                            ' String values are compared as Single, so "99.5" against a limit of
                            ' "100" passes. A value that does not parse throws FormatException,
                            ' which the outer catch records.
                            result = Single.Parse(value1) <= Single.Parse(value2)
                        Else
                            result = Single.Parse(value1) <= CType(Rule.Value, Single)
                        End If
                    ElseIf TypeOf Value Is DateTime Then
                        Dim date1 As DateTime
                        Dim date2 As DateTime

                        ' Both dates go through their string form and
                        ' ConversionService.ConvertStringToDate, which receives the same
                        ' collection for any conversion errors, so Rule.Value may be a DateTime or
                        ' a date string.
                        date1 = ConversionService.ConvertStringToDate(Value.ToString, exceptions)
                        date2 = ConversionService.ConvertStringToDate(Rule.Value.ToString, exceptions)

                        result = date1 <= date2

                    End If

                    If result Then
                        Return True
                    Else
                        ' Rule.Value is joined into the message as given, so the reader sees the
                        ' limit, for example "The value cannot be greater than 100".
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The value cannot be greater than " & Rule.Value, "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.MinValue
                    If Rule.Value Is Nothing Then
                        Return True
                    End If

                    ' MinValue mirrors MaxValue branch for branch using >=. With a limit of 0, an
                    ' Integer -1 fails and 0 passes, and unlisted types pass.
                    If TypeOf Value Is Int32 Then
                        If TypeOf Rule.Value Is String Then
                            Dim value1 As String
                            value1 = CType(Rule.Value, String)

                            result = CType(Value, Integer) >= Integer.Parse(value1)
                        Else
                            result = CType(Value, Integer) >= CType(Rule.Value, Integer)
                        End If
                    ElseIf TypeOf Value Is Decimal Then
                        If TypeOf Rule.Value Is String Then
                            Dim value1 As String
                            value1 = CType(Rule.Value, String)

                            result = CType(Value, Decimal) >= Decimal.Parse(value1)
                        Else
                            result = CType(Value, Decimal) >= CType(Rule.Value, Decimal)
                        End If
                    ElseIf TypeOf Value Is Double Then
                        If TypeOf Rule.Value Is String Then
                            Dim value1 As String
                            value1 = CType(Rule.Value, String)

                            result = CType(Value, Double) >= Double.Parse(value1)
                        Else
                            result = CType(Value, Double) >= CType(Rule.Value, Double)
                        End If
                    ElseIf TypeOf Value Is Single Then
                        If TypeOf Rule.Value Is String Then
                            Dim value1 As String
                            value1 = CType(Rule.Value, String)

                            result = CType(Value, Single) >= Single.Parse(value1)
                        Else
                            result = CType(Value, Single) >= CType(Rule.Value, Single)
                        End If
                    ElseIf TypeOf Value Is String Then
                        Dim value1 As String
                        value1 = CType(Value, String)

                        If TypeOf Rule.Value Is String Then
                            Dim value2 As String
                            value2 = CType(Rule.Value, String)

                            result = Single.Parse(value1) >= Single.Parse(value2)
                        Else
                            result = Single.Parse(value1) >= CType(Rule.Value, Single)
                        End If
                    ElseIf TypeOf Value Is DateTime Then
                        Dim date1 As DateTime
                        Dim date2 As DateTime

                        date1 = ConversionService.ConvertStringToDate(Value.ToString, exceptions)
                        date2 = ConversionService.ConvertStringToDate(Rule.Value.ToString, exceptions)

                        result = date1 >= date2

                    End If

                    If result Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The value cannot be less than " & Rule.Value, "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.RegExpresion
                    If Rule.Value Is Nothing Then
                        Return True
                    End If

                    Dim pattern As String
                    ' The pattern is taken from the rule's ToString and matched unanchored, so
                    ' "\d" passes any value containing a digit; a pattern must use ^ and $ to test
                    ' the whole value. An invalid pattern throws ArgumentException into the outer
                    ' catch.
                    pattern = Rule.Value.ToString

                    result = Regex.IsMatch(Value.ToString, pattern)

                    If result Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The data does not match the regular expression supplied." & Rule.Value, "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If


                ' Rule types not handled above pass without adding any entry.
                Case Else
                    Return True
            End Select

        Catch e As System.Exception
            ' Catches anything thrown above, including Nothing values, bad limits and failed
            ' casts. The entry is built with the generic builder rather than as a rule exception,
            ' and the rule fails.
            Dim exception1 As ExceptionService
            exception1 = CommonService.BuildException(e, "ValidateRule")
            exceptions.Add(exception1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Public overload without a column name; it uses the generic message and converts limits with
    ''' CType instead of Parse. CType from Object also converts numeric strings, so a limit of "50"
    ''' still works for the length rules. Unlike the Friend overload, MaxValue and MinValue have no
    ''' branch for string values, so a string value passes those rules unchanged.
    ''' </summary>
    Public Shared Function ValidateRule(ByVal Rule As DBRule, ByVal Value As Object, ByVal exceptions As ExceptionCollection) As Boolean
        Try
            Dim message As String = "The data provided is not valid. "
            Dim result As Boolean = True

            Select Case Rule.RuleType
                Case DBRuleEnum.CustomRule
                    If TypeOf Rule.Value Is IDBRule Then
                        Dim customRule As IDBRule

                        customRule = CType(Rule.Value, IDBRule)
                        ' As in the Friend overload, the validator writes into the same
                        ' collection, so its entries come before the generic failure.
                        result = customRule.ValidateField(Value, exceptions)

                        If result Then
                            Return True
                        Else
                            Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message, "DataService", "ValidateRule")
                            exceptions.Add(exception)
                            Return False
                        End If
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, "The object provided is not of type IDBrule", "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If
                Case DBRuleEnum.IsDate
                    ' A failed parse leaves the IsDate entry plus this rule message.
                    result = ValidationService.IsDate(Value.ToString, exceptions)
                    If result = True Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The data must a date format.", "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If
                Case DBRuleEnum.IsNumeric
                    result = ValidationService.IsNumeric(Value, exceptions)
                    If result = True Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The data must be a numeric.", "DataService", "ValidateRule")
                        exceptions.Add(exception)

                        Return False
                    End If
                Case DBRuleEnum.IsEmail
                    result = ValidationService.IsEmail(Value.ToString, exceptions)
                    If result = True Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The data must an email format.", "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.IsNotNull
                    ' Inverted test: result is True only for DBNull, so Nothing and empty strings
                    ' pass.
                    result = TypeOf Value Is DBNull

                    If result = False Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The data cannot be null.", "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.MaxLength
                    If Rule.Value Is Nothing Then
                        Return True
                    End If

                    ' CType from Object to Integer rounds a Double limit such as 10.6 to 11 before
                    ' the comparison.
                    result = Value.ToString.Length <= CType(Rule.Value, Integer)

                    If result Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The length cannot be greater than " & Rule.Value.ToString, "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.MinLength
                    If Rule.Value Is Nothing Then
                        Return True
                    End If

                    result = Value.ToString.Length >= CType(Rule.Value, Integer)

                    If result Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The length cannot be less than " & Rule.Value.ToString, "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.MaxValue
                    If Rule.Value Is Nothing Then
                        Return True
                    End If

                    ' Value types are checked in order; when none matches, including String,
                    ' result stays True and the rule passes. CType converts the limit to the
                    ' value's type, so an Integer value with a Double limit of 9.5 is compared
                    ' against 10 after banker's rounding.
                    If TypeOf Value Is Int32 Then
                        result = CType(Value, Integer) <= CType(Rule.Value, Integer)
                    ElseIf TypeOf Value Is Decimal Then
                        result = CType(Value, Decimal) <= CType(Rule.Value, Decimal)
                    ElseIf TypeOf Value Is Double Then
                        result = CType(Value, Double) <= CType(Rule.Value, Double)
                    ElseIf TypeOf Value Is Single Then
                        result = CType(Value, Single) <= CType(Rule.Value, Single)
                    ElseIf TypeOf Value Is DateTime Then
                        Dim date1 As DateTime
                        Dim date2 As DateTime

                        ' Dates are compared after a round trip through their string form by
                        ' ConversionService.ConvertStringToDate, which records into the same
                        ' collection.
                        date1 = ConversionService.ConvertStringToDate(Value.ToString, exceptions)
                        date2 = ConversionService.ConvertStringToDate(Rule.Value.ToString, exceptions)

                        result = date1 <= date2

                    End If

                    If result Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The value cannot be greater than " & Rule.Value, "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.MinValue
                    If Rule.Value Is Nothing Then
                        Return True
                    End If

                    ' Mirror of MaxValue using >=; an Integer 4 against a limit of 5 fails with
                    ' "The value cannot be less than 5".
                    If TypeOf Value Is Int32 Then
                        result = CType(Value, Integer) >= CType(Rule.Value, Integer)
                    ElseIf TypeOf Value Is Decimal Then
                        result = CType(Value, Decimal) >= CType(Rule.Value, Decimal)
                    ElseIf TypeOf Value Is Double Then
                        result = CType(Value, Double) >= CType(Rule.Value, Double)
                    ElseIf TypeOf Value Is Single Then
                        result = CType(Value, Single) >= CType(Rule.Value, Single)
                    ElseIf TypeOf Value Is DateTime Then
                        Dim date1 As DateTime
                        Dim date2 As DateTime

                        date1 = ConversionService.ConvertStringToDate(Value.ToString, exceptions)
                        date2 = ConversionService.ConvertStringToDate(Rule.Value.ToString, exceptions)

                        result = date1 >= date2

                    End If

                    If result Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The value cannot be less than " & Rule.Value, "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If

                Case DBRuleEnum.RegExpresion
                    If Rule.Value Is Nothing Then
                        Return True
                    End If

                    Dim pattern As String
                    pattern = Rule.Value.ToString

                    ' Unanchored match, as in the Friend overload; an invalid pattern ends in the
                    ' outer catch.
                    result = Regex.IsMatch(Value.ToString, pattern)

                    If result Then
                        Return True
                    Else
                        Dim exception As ExceptionService = CommonService.BuildRuleException(1000, message & "The data does not match the regular expression supplied." & Rule.Value, "DataService", "ValidateRule")
                        exceptions.Add(exception)
                        Return False
                    End If


                ' Unlisted rule types pass without adding an entry.
                Case Else
                    Return True
            End Select

        Catch e As System.Exception
            ' Any failure inside the dispatch is recorded with the generic builder, and the rule
            ' fails.
            Dim exception1 As ExceptionService
            exception1 = CommonService.BuildException(e, "ValidateRule")
            exceptions.Add(exception1)
            Return False
        End Try
    End Function
#End Region

#Region "      char.methods         "
    ''' <summary>
    ''' Private wrappers over the Char classification methods. An index outside the string throws
    ''' ArgumentOutOfRangeException and a Nothing string throws ArgumentNullException; either is
    ''' recorded and read as False.
    ''' </summary>
    Private Shared Function IsCharControl(ByVal stringValue As String, ByVal position As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            Return Char.IsControl(stringValue, position)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' This overload tests the single character it is given, so there is no string index to go out
    ''' of range.
    ''' </summary>
    Private Shared Function IsCharControl(ByVal charValue As Char, ByVal position As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            Return Char.IsControl(charValue)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Char.IsDigit accepts any Unicode decimal digit, such as Arabic-Indic digits, not only 0 to
    ''' 9.
    ''' </summary>
    Private Shared Function IsCharDigit(ByVal stringValue As String, ByVal position As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            Return Char.IsDigit(stringValue, position)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Letters include every Unicode letter category, so accented and non-Latin letters pass
    ''' alongside digits.
    ''' </summary>
    Private Shared Function IsCharLetterOrDigit(ByVal stringValue As String, ByVal position As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            Return Char.IsLetterOrDigit(stringValue, position)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Case tests use Unicode categories, so a digit or symbol is neither lower nor upper.
    ''' </summary>
    Private Shared Function IsCharLower(ByVal stringValue As String, ByVal position As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            Return Char.IsLower(stringValue, position)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' IsNumber is broader than IsDigit: it also accepts letter numbers such as Roman numeral
    ''' characters and other numbers such as the one-half fraction.
    ''' </summary>
    Private Shared Function IsCharNumber(ByVal stringValue As String, ByVal position As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            Return Char.IsNumber(stringValue, position)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scans each character of the value's ToString with Char.IsDigit and stops at the first one
    ''' that is not a digit. "0042" passes, while "-1", "3.14" and "1e5" fail. An empty string
    ''' passes because the loop runs zero times. A Nothing value throws on ToString, which is
    ''' recorded, and the result is False.
    ''' </summary>
    Public Shared Function IsNumeric(ByVal Value As Object, ByVal exceptions As ExceptionCollection) As Boolean
        Try
            Dim index As Integer

            For index = 0 To Value.ToString.Length - 1
                If Char.IsDigit(Value.ToString, index) = False Then
                    Return False
                End If
            Next

            Return True

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Punctuation covers the Unicode punctuation categories, such as hyphens, brackets and
    ''' quotation marks, but not + or $, which are symbols.
    ''' </summary>
    Private Shared Function IsCharPunctuation(ByVal stringValue As String, ByVal position As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            Return Char.IsPunctuation(stringValue, position)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A separator is a character in the space, line or paragraph separator category, so a plain
    ''' space passes but a tab does not.
    ''' </summary>
    Private Shared Function IsCharSeparator(ByVal stringValue As String, ByVal position As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            Return Char.IsSeparator(stringValue, position)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Symbols cover math, currency, modifier and other symbol categories, such as +, $ and ^.
    ''' </summary>
    Private Shared Function IsCharSymbol(ByVal stringValue As String, ByVal position As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            Return Char.IsSymbol(stringValue, position)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function

    Private Shared Function IsCharUpper(ByVal stringValue As String, ByVal position As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            Return Char.IsUpper(stringValue, position)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' White space includes tabs and line breaks as well as the separator characters tested by
    ''' IsCharSeparator.
    ''' </summary>
    Private Shared Function IsCharWhiteSpace(ByVal stringValue As String, ByVal position As Integer, ByVal exceptions As ExceptionCollection) As Boolean
        Try

            Return Char.IsWhiteSpace(stringValue, position)

        Catch e As System.Exception
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return False
        End Try
    End Function
#End Region

#Region "      IsUSZip         "
    ''' <summary>
    ''' Returns the ZIP code normalized rather than a Boolean. After trimming and removing every
    ''' hyphen and space, five characters come back unchanged, and nine come back as the first five,
    ''' a hyphen, and the last four: "12345 6789" becomes "123456789" and then "12345-6789". Any
    ''' other length, six and eight included, gives String.Empty. Only the length is examined, so
    ''' letters are returned as given.
    ''' </summary>
    Public Shared Function IsUSZip(ByVal zipCode As String, ByVal exceptions As ExceptionCollection) As String
        Try
            ' Trim removes only outer white space; the two Replace calls then strip inner hyphens
            ' and spaces, so "1-2-3-4-5" reduces to five characters and passes.
            Dim sb As New StringBuilder(zipCode.Trim())
            Dim s As String = ""

            sb.Replace("-", "")
            sb.Replace(" ", "")

            Select Case sb.Length
                Case 5
                    s = sb.ToString()
                Case 9
                    ' Inserts one copy of the hyphen at index 5, between the fifth and sixth
                    ' characters.
                    sb.Insert(5, "-", 1)
                    s = sb.ToString()
                Case 6, 8
                    s = String.Empty
                Case Else
                    s = String.Empty
            End Select
            Return s

        Catch e As System.Exception
            ' A Nothing zipCode throws on Trim. The error is recorded and Nothing, not
            ' String.Empty, is returned, so callers must test for both.
            Dim exception As ExceptionService

            exception = CommonService.BuildException(e, "ConversionService:ConvertStringToInteger")
            exceptions.Add(exception)
            exception = Nothing
            Return Nothing
        End Try

    End Function


#End Region

End Class

End Namespace
