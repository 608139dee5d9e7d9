' Sends a file as an HTTP request body by copying it from disk to the request stream in fixed-size
' chunks on a background task. As each chunk is copied, the percentage done goes to an optional
' progress object. The body length is taken from the file's size, and the file is opened again
' each time the body is written. A failure while copying is logged and then rethrown, wrapped with
' the description.
Imports System.Net.Http
Imports GaldeLio.Common6
Imports System.Threading.Tasks
Imports System.IO

Namespace Publishing6
	Public Class ProgressStreamContent
		Inherits HttpContent

		Dim _filePath As String
		Dim _progress As ProgressClass
		Dim _bufferSize As Integer
		Dim _description As String = ""

		Public Sub New(ByVal filePath As String, ByVal progress As ProgressClass, ByVal description As String)
			Me.New(filePath, progress, 4096, description)
		End Sub

		''' <summary>
		''' The progress object may be Nothing, and then nothing is reported. A buffer size of zero
		''' gives an empty buffer, so the first Read returns 0 and nothing is written.
		''' </summary>
		Public Sub New(ByVal filePath As String, ByVal progress As ProgressClass, ByVal bufferSize As Integer, ByVal description As String)

			If String.IsNullOrWhiteSpace(filePath) Then
				Throw New ArgumentNullException("content")
			End If

			_filePath = filePath
			_progress = progress
			_bufferSize = bufferSize
			_description = description

		End Sub

		Protected Overrides Function SerializeToStreamAsync(ByVal stream As Stream, ByVal context As Net.TransportContext) As Task

			Return Task.Run(
			  Sub()

				  Using MyBR.EnterMethod($"({_description})")
					  Try
						  Using fs As New FileStream(_filePath, FileMode.Open, FileAccess.Read)
							  Dim Buffer(_bufferSize - 1) As Byte
							  Dim FileLength As Long = fs.Length
							  Dim Uploaded As Long = 0

							  If _progress IsNot Nothing Then
								  _progress.CurrentActionCaption = $"Uploading {_description}..."
								  _progress.CurrentActionProgress = 0
							  End If

							  Do
								  Dim Length As Integer = fs.Read(Buffer, 0, Buffer.Length)
								  If Length <= 0 Then
									  Exit Do
								  End If
								  Uploaded += Length

								  If _progress IsNot Nothing Then
									  ' For example, a 10,000-byte file after one 4,096-byte chunk
									  ' gives 40.96.
									  _progress.CurrentActionProgress = Uploaded / FileLength * 100
								  End If

								  stream.Write(Buffer, 0, Length)

							  Loop
						  End Using

					  Catch ex As Exception
						  BRDebug.AppendException(ex)
						  Throw New Exception($"Failed to upload '{_description}'", ex)
					  End Try
				  End Using
			  End Sub)

		End Function

		''' <summary>
		''' Returns False when the file can't be opened, so no length is given.
		''' </summary>
		Protected Overrides Function TryComputeLength(ByRef length As Long) As Boolean
			Dim bRet As Boolean = False

			Try
				Using fs As New FileStream(_filePath, FileMode.Open, FileAccess.Read)
					length = fs.Length
				End Using

				bRet = True

			Catch ex As Exception

			End Try

			Return bRet
		End Function
	End Class
End Namespace
