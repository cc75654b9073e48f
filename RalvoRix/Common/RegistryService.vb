' Wraps Microsoft.Win32 registry access. It reads from the current-user and local-machine hives,
' writes values under the current user, and works on any hive of a named machine through
' RegistryKey.OpenRemoteBaseKey. It also keeps encrypted dates under HKEY_LOCAL_MACHINE\SOFTWARE:
' CreateRalvoRixKeys encrypts today's date with CryptoService and writes it into four values, and
' GetRalvoRixStartDate and GetRalvoRixLastDate decrypt them back into Dates. No method rethrows;
' each failure is built by CommonService.BuildException, appended to the caller's collection, and
' a default result is returned. Keys opened internally are closed in Finally or Using blocks. Keys
' returned by OpenSubKey and both OpenLocalMachineSubKey overloads belong to the caller.
Imports Microsoft.Win32
Imports System
Imports RalvoRix.Exception
Imports RalvoRix.Security
Namespace Common
	''' <summary>
	''' Inheriting MarshalByRefObject lets instances be used by reference across application domain
	''' boundaries, through a proxy.
	''' </summary>
	Public Class RegistryService
		Inherits MarshalByRefObject

		Private Sub New()
		End Sub

		Shared Sub New()
        End Sub

        ''' <summary>
        ''' Opens the key read-only and hands the open handle to the caller, who must close it. A
        ''' key that does not exist gives Nothing with nothing recorded. A failure such as denied
        ''' access gives Nothing plus an entry in exceptions.
        ''' </summary>
        Public Shared Function OpenLocalMachineSubKey(ByVal keyName As String, ByVal exceptions As ExceptionCollection) As RegistryKey
			Dim regKey As RegistryKey = Nothing

			Try
				regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyName)
				Return regKey
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "OpenSubKey")
				exceptions.Add(e)
				Return Nothing
			End Try
		End Function
		''' <summary>
		''' Current-user counterpart of the one-argument OpenLocalMachineSubKey, with the same
		''' ownership and Nothing rules.
		''' </summary>
		Public Shared Function OpenSubKey(ByVal keyName As String, ByVal exceptions As ExceptionCollection) As RegistryKey
			Dim regKey As RegistryKey = Nothing

			Try
                regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyName)
				Return regKey
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "OpenSubKey")
				exceptions.Add(e)
				Return Nothing
			End Try
		End Function
		''' <summary>
		''' Opens keyName read-only and then its child subKeyName. The parent is closed in Finally,
		''' but the returned child has its own handle and the caller must close it. A missing parent
		''' or a missing child both give Nothing.
		''' </summary>
		Public Shared Function OpenLocalMachineSubKey(ByVal keyName As String, ByVal subKeyName As String, ByVal exceptions As ExceptionCollection) As RegistryKey
            Dim regKey As RegistryKey = Nothing
            Dim regSubKey As RegistryKey = Nothing

            Try
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyName)
                If Not regKey Is Nothing Then
                    regSubKey = regKey.OpenSubKey(subKeyName)
                Else
                    regSubKey = Nothing
                End If
                Return regSubKey
            Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "OpenSubKey")
				exceptions.Add(e)
				Return Nothing
			Finally
				If Not regKey Is Nothing Then
					regKey.Close()
                End If
            End Try
        End Function
		''' <summary>
		''' subKeyName is used as a value name, not a key name. The key keyName is created under the
		''' current user if it is absent and opened writable. subKeyValue is then stored in it as a
		''' string value, replacing any earlier value of that name.
		''' </summary>
		Public Shared Sub CreateSubKey(ByVal keyName As String, ByVal subKeyName As String, ByVal subKeyValue As String, ByVal exceptions As ExceptionCollection)
			Dim regKey As RegistryKey = Nothing

			Try
                regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyName)
                regKey.SetValue(subKeyName, subKeyValue)
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "CreateSubbKey")
				exceptions.Add(e)
			Finally
				If Not regKey Is Nothing Then
					regKey.Close()
                End If
			End Try
		End Sub
		''' <summary>
		''' A missing value returns Nothing with no error. A missing key leaves regKey as Nothing,
		''' so GetValue throws and the result is Nothing plus an entry in exceptions. Checking the
		''' collection is the only way to tell the two cases apart.
		''' </summary>
		Public Shared Function GetSubKeyValue(ByVal keyName As String, ByVal subKeyName As String, ByVal exceptions As ExceptionCollection) As Object
			Dim regKey As RegistryKey = Nothing

			Try
                regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyName)
                Dim subKeyValue As Object = regKey.GetValue(subKeyName)
                Return subKeyValue
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "GetKey")
				exceptions.Add(e)
				Return Nothing
			Finally
				If Not regKey Is Nothing Then
					regKey.Close()
                End If
			End Try
		End Function
		''' <summary>
		''' Local-machine counterpart of GetSubKeyValue, with the same missing-key and missing-value
		''' behaviour.
		''' </summary>
		Public Shared Function GetLocalMachineSubKeyValue(ByVal keyName As String, ByVal subKeyName As String, ByVal exceptions As ExceptionCollection) As Object
			Dim regKey As RegistryKey = Nothing

			Try
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyName)
                Dim subKeyValue As Object = regKey.GetValue(subKeyName)
                Return subKeyValue
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "GetKey")
				exceptions.Add(e)
				Return Nothing
			Finally
                If Not regKey Is Nothing Then
                    regKey.Close()
                End If
			End Try
		End Function

        ''' <summary>
        ''' An empty machineName addresses the local machine. The key created by the first
        ''' CreateSubKey is closed at once and then reopened writable, and subKeyName is created
        ''' beneath it. Keys that already exist at either level are left as they are.
        ''' </summary>
        Public Shared Sub CreateKeyAndSubKey(ByVal regNode As RegistryHive, _
                ByVal machineName As String, ByVal keyName As String, _
                ByVal subKeyName As String, ByVal exceptions As ExceptionCollection)

            Try
                Using baseKey As RegistryKey = RegistryKey.OpenRemoteBaseKey(regNode, machineName)
                    baseKey.CreateSubKey(keyName).Close()
                    Using openedKey As RegistryKey = baseKey.OpenSubKey(keyName, True)
                        openedKey.CreateSubKey(subKeyName).Close()
                    End Using
                End Using
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "CreateKeyAndSubKey")
                exceptions.Add(e)
            End Try
        End Sub
        ''' <summary>
        ''' Opens subKeyName writable and deletes one value. A missing value makes DeleteValue
        ''' throw, and a missing key leaves valueKey as Nothing; both end as an entry in exceptions.
        ''' </summary>
        Public Shared Sub DeleteKeyValue(ByVal regNode As RegistryHive, _
                ByVal machineName As String, ByVal subKeyName As String, _
                ByVal keyValueName As String, ByVal exceptions As ExceptionCollection)

            Try
                Using baseKey As RegistryKey = RegistryKey.OpenRemoteBaseKey(regNode, machineName)
                    Using valueKey As RegistryKey = baseKey.OpenSubKey(subKeyName, True)
                        valueKey.DeleteValue(keyValueName)
                    End Using
                End Using
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "GetKey")
                exceptions.Add(e)
            End Try
        End Sub
		Public Shared Sub DeleteSubKey(ByVal regNode As RegistryHive, _
				ByVal machineName As String, ByVal deleteKey As String, _
				ByVal exceptions As ExceptionCollection)

			Try
                Using baseKey As RegistryKey = RegistryKey.OpenRemoteBaseKey(regNode, machineName)
                    ' Removes the key together with all of its descendant keys and values.
                    baseKey.DeleteSubKeyTree(deleteKey)
                End Using
			Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "GetKey")
				exceptions.Add(e)
			End Try
		End Sub

        ''' <summary>
        ''' Only child keys are counted, so values inside deleteKey do not prevent the deletion. A
        ''' key that has children is kept without any error being recorded, which looks the same to
        ''' the caller as a successful delete.
        ''' </summary>
        Public Shared Sub DeleteSubKeyWithNoSubItems(ByVal regNode As RegistryHive, _
                ByVal machineName As String, ByVal deleteKey As String, _
                ByVal exceptions As ExceptionCollection)

            Try
                Using baseKey As RegistryKey = RegistryKey.OpenRemoteBaseKey(regNode, machineName)
                    Dim childCount As Integer
                    Using checkKey As RegistryKey = baseKey.OpenSubKey(deleteKey)
                        childCount = checkKey.SubKeyCount
                    End Using
                    If childCount = 0 Then
                        baseKey.DeleteSubKey(deleteKey)
                    End If
                End Using
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "GetKey")
                exceptions.Add(e)
            End Try
        End Sub
        ''' <summary>
        ''' Unlike the other members, this is an instance method. It maps each value name in the key
        ''' to its data, including the empty name of a default value that has been set. On failure
        ''' the partly filled table is dropped and Nothing is returned.
        ''' </summary>
        Public Function GetKeyValues(ByVal regNode As RegistryHive, _
                ByVal machineName As String, ByVal subKeyName As String, _
                ByVal exceptions As ExceptionCollection) As System.Collections.Hashtable

            Dim keyValues As System.Collections.Hashtable
            Dim keyValueName As String

            Try
                keyValues = New System.Collections.Hashtable()
                Using baseKey As RegistryKey = RegistryKey.OpenRemoteBaseKey(regNode, machineName)
                    Using valuesKey As RegistryKey = baseKey.OpenSubKey(subKeyName)
                        Dim keyValueNames As String() = valuesKey.GetValueNames()
                        For Each keyValueName In keyValueNames
                            keyValues.Add(keyValueName, valuesKey.GetValue(keyValueName))
                        Next
                    End Using
                End Using
                Return keyValues
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "GetKey")
                exceptions.Add(e)
                Return Nothing
            End Try
        End Function
        Public Shared Function GetSubkeyCount(ByVal regNode As RegistryHive, _
                ByVal machineName As String, ByVal subKeyName As String, _
                ByVal exceptions As ExceptionCollection) As Integer

            Try
                Using baseKey As RegistryKey = RegistryKey.OpenRemoteBaseKey(regNode, machineName)
                    Using countKey As RegistryKey = baseKey.OpenSubKey(subKeyName)
                        Return countKey.SubKeyCount
                    End Using
                End Using
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "GetKey")
                exceptions.Add(e)
                ' Returning Nothing from an Integer function gives 0. A failure and a key with no
                ' children therefore return the same value, and only the exceptions collection
                ' separates them.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns only the names of direct children. A key with no children gives an empty array,
        ''' and a failure gives Nothing.
        ''' </summary>
        Public Shared Function GetSubKeyNames(ByVal regNode As RegistryHive, _
                ByVal machineName As String, ByVal subKeyName As String, _
                ByVal exceptions As ExceptionCollection) As String()

            Try
                Using baseKey As RegistryKey = RegistryKey.OpenRemoteBaseKey(regNode, machineName)
                    Using namesKey As RegistryKey = baseKey.OpenSubKey(subKeyName)
                        Return namesKey.GetSubKeyNames()
                    End Using
                End Using
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "GetKey")
                exceptions.Add(e)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Reads HKEY_LOCAL_MACHINE\SOFTWARE\SPINET value FIRST when company is exactly "MELRADEX",
        ''' otherwise ITE value X1. Any miss returns Nothing, which as a Date is Date.MinValue.
        ''' </summary>
        Public Shared Function GetRalvoRixStartDate(ByVal company As String, ByVal exceptions As ExceptionCollection) As Date
            Dim regKey As RegistryKey = Nothing
            Dim regKeySub As RegistryKey = Nothing
            Dim subKey As String
            subKey = Nothing

            Try
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE")

                If Not regKey Is Nothing Then
                    If company = "MELRADEX" Then
                        regKeySub = regKey.OpenSubKey("SPINET")
                        If Not regKeySub Is Nothing Then
                            ' If the subkey exists but lacks this value, ToString is called on
                            ' Nothing and throws. The Catch then turns that into a Nothing result
                            ' plus a recorded exception.
                            subKey = regKeySub.GetValue("FIRST").ToString()
                        End If
                    Else
                        regKeySub = regKey.OpenSubKey("ITE")
                        If Not regKeySub Is Nothing Then
                            subKey = regKeySub.GetValue("X1").ToString()
                        End If
                    End If
                    If Not regKeySub Is Nothing Then
                        ' Uses the same key literal as CreateRalvoRixKeys, which wrote these
                        ' values.
                        Dim crypto As New CryptoService("CRYPTO_KEY_PLACEHOLDER", exceptions)
                        ' The True flag matches the one CreateRalvoRixKeys passes to Encrypt. The
                        ' plaintext came from Date.Today.ToShortDateString(), so it follows the
                        ' short date pattern of the culture in effect when the keys were written.
                        Dim decryptKey As String = crypto.Decrypt(subKey, True, exceptions)
                        Return ConversionService.ConvertStringToDate(decryptKey, exceptions)
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "GetKey")
                exceptions.Add(e)
                Return Nothing
            Finally
                ' Both handles are closed whichever branch ran, including after an exception.
                If Not regKey Is Nothing Then
                    regKey.Close()
                End If
                If Not regKeySub Is Nothing Then
                    regKeySub.Close()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Reads the counterpart values to GetRalvoRixStartDate, chosen by the same company test.
        ''' Here the subkey is not checked for Nothing before GetValue. A missing subkey therefore
        ''' ends in the Catch with a recorded exception, not in a plain Nothing result.
        ''' </summary>
        Public Shared Function GetRalvoRixLastDate(ByVal company As String, ByVal exceptions As ExceptionCollection) As Date
            Dim regKey As RegistryKey = Nothing
            Dim regKeySub As RegistryKey = Nothing
            Dim subKey As String
            subKey = Nothing

            Try
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE")

                If Not regKey Is Nothing Then
                    If company = "MELRADEX" Then
                        regKeySub = regKey.OpenSubKey("SPINET")
                        subKey = regKeySub.GetValue("LAST").ToString()
                    Else
                        regKeySub = regKey.OpenSubKey("ITE")
                        subKey = regKeySub.GetValue("X2").ToString()
                    End If
                    If Not regKeySub Is Nothing Then
                        Dim crypto As New CryptoService("CRYPTO_KEY_PLACEHOLDER", exceptions)
                        Dim decryptKey As String = crypto.Decrypt(subKey, True, exceptions)
                        Return ConversionService.ConvertStringToDate(decryptKey, exceptions)
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "GetKey")
                exceptions.Add(e)
                Return Nothing
            Finally
                If Not regKey Is Nothing Then
                    regKey.Close()
                End If
                If Not regKeySub Is Nothing Then
                    regKeySub.Close()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Opening SOFTWARE under the local machine for writing needs administrative rights;
        ''' without them the call throws and the result is False. True is returned only when both
        ''' subkeys are opened or created and all four values are written.
        ''' </summary>
        Public Shared Function CreateRalvoRixKeys(ByVal exceptions As ExceptionCollection) As Boolean
            Dim regKey As RegistryKey = Nothing
            Dim regKeySub As RegistryKey = Nothing
            Dim regKeySub2 As RegistryKey = Nothing

            Try
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE", True)

                If Not regKey Is Nothing Then
                    regKeySub = regKey.CreateSubKey("SPINET")
                    regKeySub2 = regKey.CreateSubKey("ITE")
                    If Not regKeySub Is Nothing AndAlso Not regKeySub2 Is Nothing Then
                        ' Today's date is encrypted once and the same ciphertext goes into all
                        ' four values. A later call therefore resets both the start and last dates
                        ' to the day of that call, and both start-date branches read the same
                        ' date.
                        Dim today As String = Date.Today.ToShortDateString()
                        Dim crypto As New CryptoService("CRYPTO_KEY_PLACEHOLDER", exceptions)
                        Dim encryptToday As String = crypto.Encrypt(today, True, exceptions)
                        regKeySub.SetValue("FIRST", encryptToday)
                        regKeySub.SetValue("LAST", encryptToday)
                        regKeySub2.SetValue("X1", encryptToday)
                        regKeySub2.SetValue("X2", encryptToday)
                        Return True
                    End If
                    Return False
                Else
                    Return False
                End If
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "CreateSubbKey")
                exceptions.Add(e)
                Return False
            Finally
                If Not regKey Is Nothing Then
                    regKey.Close()
                End If
                If Not regKeySub Is Nothing Then
                    regKeySub.Close()
                End If
                If Not regKeySub2 Is Nothing Then
                    regKeySub2.Close()
                End If
            End Try
        End Function
	End Class
End Namespace
