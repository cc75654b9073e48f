Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Namespace Security
''' <summary>
''' Encryption class for performing fast in memory encryption and decryption
''' </summary>
Public Class CryptoService
    Inherits MarshalByRefObject


#Region "Private Variables"

    ''' <summary>
    ''' The parameterless constructor passes these two strings to GenerateKey and GenerateIV. The
    ''' key and vector are derived from them deterministically, so every instance built without
    ''' arguments gets the same pair and can read back what any other such instance encrypts.
    ''' </summary>
    Dim _keySting As String = "KEY_PLACEHOLDER"
    Dim _keyVector As String = "KEY_PLACEHOLDER"

    ''' <summary>
    ''' The crypographic key used in the algorithm
    ''' </summary>
    Dim Key As Byte() = {0, 0, 0, 0, 0, 0, 0, 0, _
                         0, 0, 0, 0, 0, 0, 0, 0}

    ''' <summary>
    ''' The crypographic initialization vector used in the algorithm
    ''' </summary>
    Dim IV As Byte() = {0, 0, 0, 0, 0, 0, 0, 0, _
                        0, 0, 0, 0, 0, 0, 0, 0}

    ''' <summary>
    ''' The cryptographic service proving used in the algorithm
    ''' </summary>
    Dim _cryptoProvider As RalvoRix.Enum.EnumerationService.CryptoProvider

#End Region


#Region "Constructor"
    ''' <summary>
    ''' Sets up a new cryptographic object
    ''' </summary>
    Public Sub New()
        ' This constructor has no exceptions collection, so a failure while deriving the key or
        ' vector reaches the caller rather than being recorded.
        Try
            Me._cryptoProvider = RalvoRix.Enum.EnumerationService.CryptoProvider.Rijndael
            Me.GenerateKey(_keySting)
            Me.GenerateIV(_keyVector)
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(ByVal EncryptionKey As String, ByVal exceptions As RalvoRix.Exception.ExceptionCollection)
        ' One string drives both derivations, so two instances built from equal strings share key
        ' and vector and can decrypt each other's output. A Nothing string makes BytesFromString
        ' return Nothing and ComputeHash throw. That failure is added to exceptions and the
        ' constructor still returns normally, so callers must inspect the collection before using
        ' the object.
        Try
            Me._cryptoProvider = RalvoRix.Enum.EnumerationService.CryptoProvider.Rijndael
            Me.GenerateKey(EncryptionKey)
            Me.GenerateIV(EncryptionKey)
        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "CryptoService")
            exceptions.Add(errorService)
        End Try
    End Sub


    ''' <summary>
    ''' Sets up a new cryptographic object
    ''' </summary>
    Public Sub New(ByVal EncryptionKey() As Byte, ByVal EncryptionVector() As Byte, ByVal exceptions As RalvoRix.Exception.ExceptionCollection)
        ' The arrays are stored as references without length checks, so later changes to them by
        ' the caller reach this instance. Rijndael accepts 16, 24 or 32 key bytes and, at its
        ' default 128-bit block, a 16-byte vector. A wrong length only surfaces when an Encrypt or
        ' Decrypt method assigns them to a provider.
        Try
            Me._cryptoProvider = RalvoRix.Enum.EnumerationService.CryptoProvider.Rijndael
            Key = EncryptionKey
            IV = EncryptionVector
        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "CryptoService")
            exceptions.Add(errorService)
        End Try
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Generates a random password of the specified length
    ''' </summary>
    ''' <param name="passwordLength">The provided password length</param>
    ''' <returns>A random password of specified length</returns>
    Public Function GeneratePassword(ByVal passwordLength As Integer, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String

        ' The evaluation check sits outside the Try, so an expired copy raises
        ' ApplicationException to the caller instead of adding an entry to exceptions and
        ' returning Nothing.
        If RalvoRix.Common.CommonService.Evaluation AndAlso RalvoRix.Common.CommonService.HasExpired() Then
            Throw New ApplicationException("The evaluation copy has expired.")
        End If

        Dim returnData As String

        Try
            'Allowed pasword characters 
            Dim allowedChars As String = "AEIOUBCDFGHJKLMNPQRSTVWXYZ"
            Dim returnCharacters As String = ""
            Dim toggle As Boolean = True
            Dim generated As Integer
            Dim r As New RNGCryptoServiceProvider()

            ' A passwordLength of zero or less skips the loop and returns an empty string.
            For i As Integer = 0 To passwordLength - 1
                If toggle Then
                    ' Math.IEEERemainder(i, 2) is zero for each even i and plus or minus one for
                    ' odd i. Even positions therefore draw indexes 5 to 25, the 21 consonants, and
                    ' odd positions draw indexes 0 to 4, the five vowels. A length of 5 yields a
                    ' pattern such as "BADEK".
                    If Math.IEEERemainder(i, 2) = 0 Then
                        generated = NextRandom(r, 5, 26)
                    Else
                        generated = NextRandom(r, 0, 5)
                    End If
                Else
                    generated = NextRandom(r, 0, 26)
                End If
                ' NextRandom's exclusive upper bound of 26 keeps generated at or below 25, the
                ' last index of allowedChars.
                returnCharacters &= allowedChars.Substring(generated, 1)
            Next

            'Return the password
            returnData = returnCharacters

        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "EncryptionService:EncryptStream")
            exceptions.Add(errorService)
            Return Nothing
        End Try

        Return returnData
    End Function

    ''' <summary>
    ''' Generates a SHA1 hash of the given string
    ''' </summary>
    ''' <param name="stringValue">String to be hashed</param>
    ''' <returns>Hash of the specified string</returns>
    Public Function GenerateHashString(ByVal stringValue As String, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String

        ' As in GeneratePassword, an expired evaluation copy throws to the caller before the Try
        ' is reached.
        If RalvoRix.Common.CommonService.Evaluation AndAlso RalvoRix.Common.CommonService.HasExpired() Then
            Throw New ApplicationException("The evaluation copy has expired.")
        End If

        Dim returnData As String
        Try

            ' Text is hashed as its UTF-16 little-endian bytes, so the result differs from a SHA-1
            ' of the same text's UTF-8 bytes. A Nothing input is recorded by BytesFromString and
            ' then again when ComputeHash throws, leaving two entries.
            Dim stringBytes() As Byte = BytesFromString(stringValue, exceptions)
            Dim localHash As SHA1Managed = New SHA1Managed()
            Dim hashBytes() As Byte = localHash.ComputeHash(stringBytes)

            ' SHA-1 yields 20 bytes, which become 40 uppercase hex characters.
            returnData = BytesToHexString(hashBytes, exceptions)

        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "EncryptionService:EncryptStream")
            exceptions.Add(errorService)
            Return Nothing
        End Try

        Return returnData
    End Function

    ''' <summary>
    ''' Encrypts the given stream
    ''' </summary>
    ''' <param name="dataStream">Stremable data object</param>
    ''' <returns>Encrypted memory stream</returns>
    Public Function Encrypt(ByVal dataStream As MemoryStream, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As MemoryStream


        Dim returnStream As MemoryStream = New MemoryStream
        Dim crytoTransform As ICryptoTransform = Nothing

        ' Every constructor sets _cryptoProvider to Rijndael and nothing else assigns it, so the
        ' Rijndael branch is the one taken, with Key and IV applied to a fresh provider on each
        ' call. This Select is outside the Try, so a key or vector length the provider rejects
        ' reaches the caller rather than exceptions.
        Select Case Me._cryptoProvider
            Case RalvoRix.Enum.EnumerationService.CryptoProvider.DES
                Dim cryptoProvider As DESCryptoServiceProvider = New DESCryptoServiceProvider
                cryptoProvider.Key = Key
                cryptoProvider.IV = IV
                crytoTransform = cryptoProvider.CreateEncryptor

            Case RalvoRix.Enum.EnumerationService.CryptoProvider.RC2
                Dim cryptoProvider As RC2CryptoServiceProvider = New RC2CryptoServiceProvider
                cryptoProvider.Key = Key
                cryptoProvider.IV = IV
                crytoTransform = cryptoProvider.CreateEncryptor

            Case RalvoRix.Enum.EnumerationService.CryptoProvider.Rijndael
                Dim cryptoProvider As RijndaelManaged = New RijndaelManaged
                cryptoProvider.Key = Key
                cryptoProvider.IV = IV
                crytoTransform = cryptoProvider.CreateEncryptor

            Case RalvoRix.Enum.EnumerationService.CryptoProvider.TrippleDES
                Dim cryptoProvider As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider
                cryptoProvider.Key = Key
                cryptoProvider.IV = IV
                crytoTransform = cryptoProvider.CreateEncryptor


        End Select

        Try
            Dim cryptStream As CryptoStream = New CryptoStream(returnStream, crytoTransform, CryptoStreamMode.Write)

            ' ToArray copies the whole buffer regardless of Position, so all of dataStream is
            ' encrypted even when it is not positioned at its start.
            Dim buf As Byte() = CType(dataStream.ToArray(), Byte())
            Dim length As Integer = CType(dataStream.Length(), Integer)
            cryptStream.Write(buf, 0, length)

            ' FlushFinalBlock pads and writes the last block. With the default PKCS7 padding and a
            ' 16-byte block, 10 input bytes become 16 bytes of ciphertext, 16 become 32, and an
            ' empty stream still yields one 16-byte block.
            cryptStream.FlushFinalBlock()
            cryptStream.Close()

            ' Closing cryptStream also closes returnStream, and ToArray still works on a closed
            ' MemoryStream. The bytes are copied into a fresh stream positioned at zero that the
            ' caller can read directly.
            Return New MemoryStream(returnStream.ToArray())

        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "EncryptionService:EncryptStream")
            exceptions.Add(errorService)
            Return Nothing
        Finally
            returnStream = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Decrypts the given stream
    ''' </summary>
    ''' <param name="dataStream">Data to Decrypted</param>
    ''' <returns>Decrypted memory stream</returns>
    Public Function Decrypt(ByVal dataStream As MemoryStream, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As MemoryStream

        Dim crytoTransform As ICryptoTransform = Nothing
        Dim length As Integer

        Select Case Me._cryptoProvider
            Case RalvoRix.Enum.EnumerationService.CryptoProvider.DES
                Dim cryptoProvider As DESCryptoServiceProvider = New DESCryptoServiceProvider
                cryptoProvider.Key = Key
                cryptoProvider.IV = IV
                crytoTransform = cryptoProvider.CreateDecryptor

            Case RalvoRix.Enum.EnumerationService.CryptoProvider.RC2
                Dim cryptoProvider As RC2CryptoServiceProvider = New RC2CryptoServiceProvider
                cryptoProvider.Key = Key
                cryptoProvider.IV = IV
                crytoTransform = cryptoProvider.CreateDecryptor

            Case RalvoRix.Enum.EnumerationService.CryptoProvider.Rijndael
                Dim cryptoProvider As RijndaelManaged = New RijndaelManaged
                cryptoProvider.Key = Key
                cryptoProvider.IV = IV
                crytoTransform = cryptoProvider.CreateDecryptor

            Case RalvoRix.Enum.EnumerationService.CryptoProvider.TrippleDES
                Dim cryptoProvider As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider
                cryptoProvider.Key = Key
                cryptoProvider.IV = IV
                crytoTransform = cryptoProvider.CreateDecryptor

        End Select

        'First, get the encrypted byte array from the original memory stream
        Try
            ' In Read mode the ciphertext is pulled from dataStream's current Position, so the
            ' stream must be positioned at its start. The string overload passes a new stream at
            ' zero.
            Dim cryptStream As CryptoStream = New CryptoStream(dataStream, crytoTransform, CryptoStreamMode.Read)
            ' The buffer is sized to the ciphertext length, which covers the plaintext because
            ' padding removal only shortens it. For example, 32 bytes of ciphertext from a 20-byte
            ' plaintext get a 32-byte buffer.
            Dim decryptBytes(CInt(dataStream.Length - 1)) As Byte
            length = CType(dataStream.Length(), Integer)
            Dim read As Integer = cryptStream.Read(decryptBytes, 0, length)

            cryptStream.Close()

            'Create a temporary memory stream and write the decrypted bytes to it.
            Dim decryptedStream As MemoryStream = New MemoryStream
            ' Only the count returned by Read is copied, so the unused tail of the oversized
            ' buffer is dropped.
            decryptedStream.Write(decryptBytes, 0, read)

            ' After Write the returned stream's Position is at its end, so callers using Read must
            ' seek to zero first. The string overload uses ToArray, which ignores Position.
            Return decryptedStream

        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "EncryptionService:EncryptStream")
            exceptions.Add(errorService)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Encrypts a string
    ''' </summary>
    ''' <param name="dataString">String to be encrypted</param>
    ''' <returns>Encrypted String</returns>
    Public Function Encrypt(ByVal dataString As String, ByVal base64 As Boolean, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String

        Dim cryptoStream As MemoryStream = New MemoryStream
        Dim returnStream As MemoryStream
        Dim returnData As String

        Try
            ' The string is encrypted as its UTF-16 little-endian bytes, and the matching Decrypt
            ' overload decodes with the same encoding.
            Dim byteArray() As Byte = BytesFromString(dataString, exceptions)
            Dim localStream As MemoryStream = New MemoryStream(byteArray)

            ' A failure in the stream overload is recorded there and returns Nothing. ToArray
            ' below then throws, and the catch here records a second entry before returning
            ' Nothing.
            returnStream = Encrypt(localStream, exceptions)

            ' The base64 flag picks the text form of the ciphertext, and Decrypt must get the same
            ' flag to reverse it. For example, 10 characters give 20 bytes, 32 bytes of ciphertext
            ' and 44 Base64 characters.
            If base64 Then
                returnData = Convert.ToBase64String(returnStream.ToArray)
            Else
                returnData = BytesToString(returnStream.ToArray(), exceptions)
            End If

            Return returnData

        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "EncryptionService:EncryptStream")
            exceptions.Add(errorService)
            Return Nothing
        Finally
            cryptoStream = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Decryptes the data
    ''' </summary>
    ''' <param name="dataString">Encrypted data</param>
    ''' <returns>Decrypted data stream in string format</returns>
    Public Function Decrypt(ByVal dataString As String, ByVal base64 As Boolean, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String
        Dim returnStream As MemoryStream
        Dim returnData As String

        Try
            Dim byteArray() As Byte

            ' FromBase64String throws FormatException on text that is not valid Base64, and the
            ' catch below records that.
            If base64 Then
                byteArray = Convert.FromBase64String(dataString)
            Else
                byteArray = BytesFromString(dataString, exceptions)
            End If

            Dim localStream As MemoryStream = New MemoryStream(byteArray)

            ' A wrong key or vector, or damaged input, typically fails padding removal inside the
            ' stream overload, which records it and returns Nothing. ToArray then throws here and
            ' a second entry is added before Nothing is returned.
            returnStream = Decrypt(localStream, exceptions)

            returnData = BytesToString(returnStream.ToArray, exceptions)

        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "EncryptionService:EncryptStream")
            exceptions.Add(errorService)
            Return Nothing
        End Try

        Return returnData
    End Function


    ''' <summary>
    ''' Encrypts the specified file
    ''' </summary>
    ''' <param name="fileToEncrypt">Source file to be encrypted</param>
    ''' <param name="destinationFile">Destination file resulting from the encryption</param>
    ''' <returns>True on success, False on failiure</returns>
    Public Function Encrypt(ByVal fileToEncrypt As String, ByVal destinationFile As String, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean

        ' As with GeneratePassword, an expired evaluation copy throws to the caller outside the
        ' Try; the stream and string overloads have no such check.
        If RalvoRix.Common.CommonService.Evaluation AndAlso RalvoRix.Common.CommonService.HasExpired() Then
            Throw New ApplicationException("The evaluation copy has expired.")
        End If

        Dim crytoTransform As ICryptoTransform = Nothing
        Dim cryptStream As CryptoStream
        Dim unencryptedfs As FileStream = Nothing
        Dim encryptedfs As FileStream = Nothing

        encryptedfs = Nothing
        unencryptedfs = Nothing
        cryptStream = Nothing

        Try
            Dim streamWriter As StreamWriter
            ' Paths are compared after lowercasing and trimming, so "Report.TXT" and " report.txt"
            ' count as the same file.
            Dim isSameFile As Boolean = (destinationFile.ToLower.Trim = fileToEncrypt.ToLower.Trim)

            unencryptedfs = File.OpenRead(fileToEncrypt)

            Dim tmpFile As String
            ' When source and destination match, output goes to a new file from GetTempFileName
            ' while the source is still open for reading, and is copied over the source
            ' afterwards.
            If isSameFile Then
                tmpFile = System.IO.Path.GetTempFileName()
            Else
                tmpFile = destinationFile
            End If
            If File.Exists(tmpFile) = False Then
                streamWriter = File.CreateText(tmpFile)
                streamWriter.Close()
            End If
            ' File.Create truncates an existing destination, so its old content is gone even if
            ' encryption then fails.
            encryptedfs = File.Create(tmpFile)

            ' The file overloads always build a RijndaelManaged from Key and IV and never consult
            ' _cryptoProvider.
            Dim aes As RijndaelManaged = New RijndaelManaged
            aes.Key = Key
            aes.IV = IV

            crytoTransform = aes.CreateEncryptor

            cryptStream = New CryptoStream(encryptedfs, crytoTransform, CryptoStreamMode.Write)

            ' The whole source is read into one buffer, and CInt throws OverflowException for a
            ' file longer than Int32.MaxValue bytes, which yields False. An empty file gives a
            ' zero-length buffer and, after FlushFinalBlock, a 16-byte output file.
            Dim buf(CInt(unencryptedfs.Length - 1)) As Byte
            unencryptedfs.Read(buf, 0, CInt(unencryptedfs.Length))

            cryptStream.Write(buf, 0, CInt(unencryptedfs.Length))
            cryptStream.FlushFinalBlock()
            cryptStream.Close()

            unencryptedfs.Close()
            encryptedfs.Close()

            ' Both streams are already closed, so tmpFile is complete and the source handle
            ' released before ReplaceFile copies over it.
            If isSameFile = True Then
                Return ReplaceFile(tmpFile, destinationFile)
            Else
                Return True
            End If
        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "EncryptionService:EncryptStream")
            exceptions.Add(errorService)
            Return False
        Finally
            If unencryptedfs IsNot Nothing Then unencryptedfs.Close()
            If encryptedfs IsNot Nothing Then encryptedfs.Close()
            unencryptedfs = Nothing
            encryptedfs = Nothing
            encryptedfs = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Decrypts the specified file
    ''' </summary>
    ''' <param name="fileToDecrypt">Source file to be decrypted</param>
    ''' <param name="destinationFile">Destination file resulting from the decryption</param>
    ''' <remarks>True on success, False on failiure</remarks>
    Public Function Decrypt(ByVal fileToDecrypt As String, ByVal destinationFile As String, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean


        If RalvoRix.Common.CommonService.Evaluation AndAlso RalvoRix.Common.CommonService.HasExpired() Then
            Throw New ApplicationException("The evaluation copy has expired.")
        End If

        Dim crytoTransform As ICryptoTransform = Nothing
        Dim cryptStream As CryptoStream
        Dim encryptedfs As FileStream = Nothing
        Dim unencryptedfs As FileStream = Nothing

        unencryptedfs = Nothing
        encryptedfs = Nothing
        cryptStream = Nothing

        Try
            ' The same lowercased, trimmed comparison as the file Encrypt decides whether a
            ' temporary file is used.
            Dim isSameFile As Boolean = (destinationFile.ToLower.Trim = fileToDecrypt.ToLower.Trim)

            'Open the file to be decrypted
            encryptedfs = File.OpenRead(fileToDecrypt)

            Dim tmpFile As String
            If isSameFile Then
                tmpFile = Path.GetTempFileName()
            Else
                tmpFile = destinationFile
            End If

            If File.Exists(tmpFile) = False Then
                Dim st As StreamWriter = File.CreateText(tmpFile)
                st.Close()
            End If

            unencryptedfs = File.Create(tmpFile)

            Dim aes As RijndaelManaged = New RijndaelManaged
            aes.Key = Key
            aes.IV = IV

            ' Key and IV must match those used to encrypt. Otherwise padding removal fails during
            ' the Read below, the error is recorded and False is returned, with the destination
            ' already created or truncated by File.Create.
            crytoTransform = aes.CreateDecryptor

            'Set up the stream
            cryptStream = New CryptoStream(encryptedfs, crytoTransform, CryptoStreamMode.Read)

            'Create the Buffer
            Dim buf(CInt(encryptedfs.Length - 1)) As Byte

            'Read the encrypted stream
            Dim read As Integer = cryptStream.Read(buf, 0, CInt(encryptedfs.Length))

            'Close out the streams
            cryptStream.Close()
            encryptedfs.Close()

            'Write the decrypted stream to the unencrypted file
            unencryptedfs.Write(buf, 0, read)
            ' Closing flushes the plaintext to tmpFile before ReplaceFile reads from it.
            unencryptedfs.Close()
            cryptStream.Close()

            If isSameFile = True Then
                Try
                    Return ReplaceFile(tmpFile, destinationFile)
                Finally
                    ' The Finally deletes the temporary file whether the copy succeeded, returned
                    ' False after CheckWriteAccess gave up, or threw.
                    File.Delete(tmpFile)
                End Try
            Else
                Return True
            End If
        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "EncryptionService:EncryptStream")
            exceptions.Add(errorService)
            Return False
        Finally
            If encryptedfs IsNot Nothing Then encryptedfs.Close()
            If unencryptedfs IsNot Nothing Then unencryptedfs.Close()
            encryptedfs = Nothing
            unencryptedfs = Nothing
            unencryptedfs = Nothing
        End Try
    End Function

#End Region

#Region "private Methods"

    ''' <summary>
    ''' Gets an array of bytes from the specified string
    ''' </summary>
    ''' <param name="stringData">String to be converted</param>
    ''' <param name="exceptions">The ExceptionCollection to store exceptions</param>
    ''' <returns>byte array equivalent of the specified string</returns>
    Private Function BytesFromString(ByVal stringData As String, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Byte()
        Try
            ' Encoding.Unicode is UTF-16 little-endian with two bytes per character, so "AB"
            ' becomes the four bytes 41 00 42 00. A Nothing string raises ArgumentNullException,
            ' which is recorded before Nothing is returned.
            Return System.Text.Encoding.Unicode.GetBytes(stringData)
        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "EncryptionService:EncryptStream")
            exceptions.Add(errorService)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Gets the specified string equivalent of the specified byte array
    ''' </summary>
    ''' <param name="byteArray">Byte array</param>
    ''' <param name="exceptions">The ExceptionCollection to store exceptions</param>
    ''' <returns>String equivalent of the specified array of bytes</returns>
    Private Function BytesToHexString(ByVal byteArray() As Byte, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String
        Try
            ' A capacity of 40 fits the hex text of a 20-byte SHA-1 hash, and longer input simply
            ' grows the builder.
            Dim sb As StringBuilder = New StringBuilder(40)

            For Each b As Byte In byteArray
                ' "x2".ToUpper() gives the format "X2", so each byte becomes two uppercase digits
                ' with a leading zero: 10 becomes "0A" and 171 becomes "AB". The finished text has
                ' no braces, so AppendFormat appends it unchanged.
                sb.AppendFormat(b.ToString("x2".ToUpper()))
            Next b

            Return sb.ToString()

        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "EncryptionService:EncryptStream")
            exceptions.Add(errorService)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Gets the specified string equivalent of the specified byte array
    ''' </summary>
    ''' <param name="byteArray">Byte array</param>
    ''' <param name="exceptions">The ExceptionCollection to store exceptions</param>
    ''' <returns>String equivalent of the specified array of bytes</returns>
    Private Function BytesToString(ByVal byteArray() As Byte, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String
        Try
            ' Reverses BytesFromString with the same UTF-16 little-endian encoding. A Nothing
            ' array raises ArgumentNullException, which is recorded before Nothing is returned.
            Return System.Text.Encoding.Unicode.GetString(byteArray)
        Catch ex As System.Exception
            Dim errorService As RalvoRix.Exception.ExceptionService = RalvoRix.Common.CommonService.BuildException(ex, "EncryptionService:EncryptStream")
            exceptions.Add(errorService)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns a cryptographically strong random number in the specified range
    ''' </summary>
    ''' <param name="rng">The random number generator</param>
    ''' <param name="minValue">Inclusive lower bound</param>
    ''' <param name="maxValue">Exclusive upper bound</param>
    ''' <returns>A random number from minValue to maxValue - 1</returns>
    Private Function NextRandom(ByVal rng As RandomNumberGenerator, ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        Dim buffer(3) As Byte
        rng.GetBytes(buffer)
        Dim value As UInteger = BitConverter.ToUInt32(buffer, 0)
        ' The 32-bit value is reduced modulo the range width and shifted by minValue: for 5 and 26
        ' the width is 21, giving 5 to 25. Equal bounds make the Mod throw DivideByZeroException.
        ' maxValue below minValue makes CUInt of the negative width throw OverflowException.
        Return minValue + CInt(value Mod CUInt(maxValue - minValue))
    End Function

    ''' <summary>
    ''' Initializes the private key from the specified string key.
    ''' </summary>
    ''' <param name="stringKey">A string key consisting of A-Z or 0-9</param>
    Private Sub GenerateKey(ByVal stringKey As String)
        Try
            Dim exceptions As RalvoRix.Exception.ExceptionCollection = New RalvoRix.Exception.ExceptionCollection
            Dim hash As SHA256Managed = New SHA256Managed()
            ' SHA-256 turns any key string into exactly 32 bytes, a 256-bit size Rijndael accepts,
            ' whatever the string's length. Errors from BytesFromString go into a local collection
            ' that is discarded. A Nothing string then makes ComputeHash throw, and that is
            ' rethrown to the constructor.
            Key = hash.ComputeHash(BytesFromString(stringKey, exceptions))
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Initializes the private key and the initialization vector from the specified string key.
    ''' </summary>
    ''' <param name="stringKey">A string key consisting of A-Z or 0-9</param>
    Private Sub GenerateIV(ByVal stringKey As String)
        Try
            Dim exceptions As RalvoRix.Exception.ExceptionCollection = New RalvoRix.Exception.ExceptionCollection
            Dim hash As SHA256Managed = New SHA256Managed()
            Key = hash.ComputeHash(BytesFromString(stringKey, exceptions))
            Dim base64key As String = Convert.ToBase64String(Key)
            ' Base64 of the 32-byte hash is 44 characters. Remove(0, 44 - 16) drops the first 28
            ' and keeps the last 16, whose ASCII bytes form a 16-byte vector matching Rijndael's
            ' default 128-bit block.
            IV = System.Text.Encoding.ASCII.GetBytes(base64key.Remove(0, base64key.Length - 16))
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the specified target file with the temp file
    ''' </summary>
    ''' <param name="TempFile">The string path to the temp file</param>
    ''' <param name="TargetFile">The string path to the target file</param>
    ''' <returns>True on success, False on failure</returns>
    Private Function ReplaceFile(ByVal TempFile As String, ByVal TargetFile As String) As Boolean

        Dim returnValue As Boolean = False

        ' The copy runs only when CheckWriteAccess gains exclusive write access within its
        ' retries; otherwise False is returned and the target is left as it was.
        If (CheckWriteAccess(TargetFile)) Then
            System.IO.File.Copy(TempFile, TargetFile, True)
            returnValue = True
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Opening for write with FileShare.None fails while any other handle holds the file.
    ''' FileMode.Append keeps existing content and creates the file if it is missing.
    ''' </summary>
    Private Function CheckWriteAccess( _
    ByVal fileName As String) As Boolean
        Dim attempt As Int32 = 0
        Dim maxAttempts As Int32 = 10
        Dim wait_time As Int32 = 200

        ' There are at most 10 attempts with a 200 ms sleep after each failure, so a file that
        ' stays locked returns False after about 2 seconds.
        While (attempt < maxAttempts)
            Try
                Dim fs As System.IO.FileStream = _
                    New System.IO.FileStream(fileName, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.None)
                fs.Close()
                Return True
            Catch
                ' Every exception, whether a lock, a missing directory or denied permission, is
                ' treated as a reason to wait and retry.
                System.Threading.Thread.Sleep(wait_time)
            Finally
                attempt += 1
            End Try
        End While

        Return False
    End Function
#End Region

End Class
End Namespace
