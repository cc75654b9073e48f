' Shared helpers wrap System.IO calls to create, write, append, read, compare, copy, move and
' delete files and directories. The helpers share no state, and the private constructor stops
' instances from being created. Some helpers catch every exception and return False or Nothing in
' its place. The rest let the framework's exceptions reach the caller.
Imports System.IO

Public Class FileManager

#Region "Constructor"

	Private Sub New()

	End Sub

	Shared Sub New()

	End Sub

#End Region

	Public Shared Sub WriteFile(ByVal File As String, ByVal Contents As String)
		' CreateNew throws IOException when the file already exists, so this never overwrites.
		' OpenFileForWrite replaces a file instead.
		Dim fs As New FileStream(File, FileMode.CreateNew)
		Dim s As New StreamWriter(fs)
		s.BaseStream.Seek(0, SeekOrigin.End)
		s.Write(Contents)
		s.Flush()
		s.Close()
		fs.Close()
	End Sub

	Public Shared Function AppendToFile(ByVal fileName As String, ByVal What As String) As Boolean
		Try
			' AppendText creates the file if it is missing. A CrLf is written before the text, so
			' each appended entry starts on a new line, and a newly created file therefore begins
			' with a blank line.
			With File.AppendText(fileName)
				.NewLine = ControlChars.CrLf
				.WriteLine()
				.Write(What)
				.Flush()
				.Close()
				Return True
			End With
		Catch
			Return False
		End Try
	End Function

	''' <summary>
	''' Returns the open stream, which the caller must close. File.Create truncates an existing
	''' file, and any failure yields Nothing.
	''' </summary>
	Public Shared Function CreateFile(ByVal fileName As String) As FileStream
		Try
			Return File.Create(fileName)
		Catch
			Return Nothing
		End Try
	End Function

	Public Shared Function CreateDir(ByVal dirName As String) As DirectoryInfo
		Return Directory.CreateDirectory(dirName)
	End Function

	''' <summary>
	''' Both files are opened with FileMode.Open, so a missing file throws. If the second open
	''' fails, the first stream is closed before the exception is rethrown.
	''' </summary>
	Public Shared Function CompareFiles(ByVal File1 As String, ByVal File2 As String) As Boolean
		Dim result As Boolean = True
		Dim fs1 As New FileStream(File1, FileMode.Open)
		Dim fs2 As FileStream = Nothing
		Try
			fs2 = New FileStream(File2, FileMode.Open)
		Catch
			fs1.Close()
			Throw
		End Try
		' Use the Length property to determine if both files have the same length
		If fs1.Length <> fs2.Length Then
			result = False
		Else
			' If they are the same length, then compare each byte 
			Dim byte1A As Integer
			Dim byte2A As Integer
			' Equal lengths mean both streams reach -1 on the same read. For two identical 3-byte
			' files, reads one to three match, the fourth returns -1 on both, and the loop ends
			' with result True.
			Do
				byte1A = fs1.ReadByte()
				byte2A = fs2.ReadByte()
				If byte1A <> byte2A Then
					result = False ' If they get to a byte that is not the same, then break out
					Exit Do
				End If
			Loop While Not byte1A = -1
		End If
		fs1.Close()
		fs2.Close()
		Return result
	End Function

	Public Shared Function DeleteDir(ByVal dirName As String, ByVal recursiveDeletion As Boolean) As Boolean
		Try
			Directory.Delete(dirName, recursiveDeletion)
			Return True
		Catch
			Return False
		End Try
	End Function

	Public Shared Function DeleteFile(ByVal fileName As String) As Boolean
		Try
			File.Delete(fileName)
			Return True
		Catch
			Return False
		End Try
	End Function

	Public Shared Function DirExists(ByVal directoryPath As String) As Boolean
		If Directory.Exists(directoryPath) Then
			Return True
		Else
			Return False
		End If
	End Function

	Public Shared Function FileExists(ByVal fileName As String) As Boolean
		Return File.Exists(fileName)
	End Function

	Public Shared Function GetCurrentAppDir() As String
		Return Directory.GetCurrentDirectory
	End Function

	Public Shared Function MoveFile(ByVal sourceFileName As String, ByVal destFileName As String) As Boolean
		Try
			File.Move(sourceFileName, destFileName)
			Return True
		Catch
			Return False
		End Try
	End Function

	Public Shared Function OpenFileForWrite(ByVal fileName As String, ByVal myTextToWrite As String) As Boolean
		Try
			With File.CreateText(fileName)
				.NewLine = ControlChars.CrLf
				.Write(myTextToWrite)
				.WriteLine()
				.Flush()
				.Close()
				Return True
			End With
		Catch
			Return False
		End Try
	End Function

	''' <summary>
	''' Copies only the top-level files of sourceDir, not its subdirectories. File.Copy does not
	''' overwrite, so an existing destination file throws and leaves the earlier copies in place.
	''' </summary>
	Public Shared Sub CopyFiles(ByVal sourceDir As String, ByVal destDir As String)
		' Make sure that the paths end in a directory separator
		If Not sourceDir.EndsWith(Path.DirectorySeparatorChar) Then sourceDir &= Path.DirectorySeparatorChar
		If Not destDir.EndsWith(Path.DirectorySeparatorChar) Then destDir &= Path.DirectorySeparatorChar

		' Setup the directories as arrays and then loop through and copy each file
		Dim fileDirList() As String = Directory.GetFiles(sourceDir)
		Dim shortFileName As String
		Dim i As Integer
		For i = 0 To fileDirList.GetUpperBound(0)
			' Extract the file name from the path array
			shortFileName = Path.GetFileName(fileDirList(i))
			File.Copy(fileDirList(i), destDir & shortFileName)
		Next i
	End Sub

	Public Shared Sub EraseDirectory(ByVal Directory As System.String)
		Dim SubDirectories() As System.String
		Dim NextDirectory As System.String
		Dim Directories() As System.String
		' Delete all the files from this directory
		Dim File As System.String
		Dim Files() As System.String = _
			System.IO.Directory.GetFiles(Directory)
		For Each File In Files
			System.IO.File.Delete(File)
		Next File
		' Recursively delete directories
		Directories = System.IO.Directory.GetDirectories(Directory)
		For Each NextDirectory In Directories
			EraseDirectory(NextDirectory)
		Next
		' Finally, erase this directory
		System.IO.Directory.Delete(Directory)
	End Sub

	''' <summary>
	''' Rebuilds the text line by line, adding Environment.NewLine after every line. A file holding
	''' "a", CrLf, "b" comes back as "a", NewLine, "b", NewLine, and an empty file yields Nothing
	''' because Contents starts unassigned.
	''' </summary>
	Public Shared Function ReadFile(ByVal File As String) As String
		Dim fs As New FileStream(File, FileMode.Open, FileAccess.Read)
		Dim s As New StreamReader(fs)
		Dim Contents As String
		s.BaseStream.Seek(0, SeekOrigin.Begin)
		While s.Peek() > -1
			Contents += s.ReadLine() & Environment.NewLine
		End While
		s.Close()
		fs.Close()
		Return Contents
	End Function

End Class
