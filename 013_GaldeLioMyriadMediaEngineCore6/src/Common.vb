' Holds the shared WPF binding converters plus two small helpers: a progress tracker and a pair of
' commands that open links. ProgressClassTracker builds on ProgressClass and relays each added
' item's PropertyChanged notifications through one event, so a listener can watch every item
' without subscribing to each. Helpers exposes Prism commands that open a URL through the shell;
' the help variant first records a metrics event through one shared Helpers instance built when
' the class is first used. The converters do not share state, and only BoolRadioConverter has a
' setting, Inverse. Most converters are one-way; their ConvertBack throws or hands the value back
' unchanged.
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports GaldeLio.Common6
Imports Prism.Commands

''' <summary>
''' Progress collection that also reports property changes of its items, so one subscription on the
''' tracker covers every item added through AddAction.
''' </summary>
Public Class ProgressClassTracker
	Inherits ProgressClass

	Public Sub New()
	End Sub

	Public Sub New(newCaption As String)
		MyBase.New(newCaption)
	End Sub

	Public Sub New(newCaption As String, supportsStartedFinished As Boolean)
		MyBase.New(newCaption, supportsStartedFinished)
	End Sub


	''' <summary>
	''' The base call decides whether the item is accepted. A negative index means it was not added,
	''' so no handler is attached. A non-negative index means later changes on the item are
	''' forwarded through ProgressActionItemPropertyChanged.
	''' </summary>
	Public Overrides Function AddAction(newAction As ProgressItem) As Integer
		Dim i As Integer
		i = MyBase.AddAction(newAction)
		If i >= 0 Then
			AddHandler newAction.PropertyChanged, AddressOf ActionPropertyChangedHandler
		End If
		Return i
	End Function

	''' <summary>
	''' Raised with the tracker as sender and the changed item as a separate argument, so listeners
	''' get both the collection and the item that changed.
	''' </summary>
	Public Event ProgressActionItemPropertyChanged(sender As Object, action As ProgressItem, e As PropertyChangedEventArgs)

	''' <summary>
	''' The sender is always an item wired up in AddAction, so the DirectCast to ProgressItem
	''' matches what was subscribed.
	''' </summary>
	Private Sub ActionPropertyChangedHandler(sender As Object, e As PropertyChangedEventArgs)
		RaiseEvent ProgressActionItemPropertyChanged(Me, DirectCast(sender, ProgressItem), e)
	End Sub
End Class

Namespace Global.GaldeLio

#If False Then ' A repeat of GaldeLio.SharedMethods, which Common6 builds (Public) for every part: it stays out of the build.
	Public Class SharedMethods

		''' <summary>
		'''     Creates the given directory
		''' </summary>
		''' <param name="directory">Directory to create</param>
		''' <returns>True - Folder created succesfully, False - Failed</returns>
		Public Shared Function CreateDirectory(directory As String, Optional silentMode As Boolean = False) As Boolean
			___BRDebug.EnterMethod(String.Format("Directory='{0}',SilentMode={1}", directory, silentMode.ToString))
			' A trailing backslash is trimmed first, so "C:\Temp\" and "C:\Temp" are treated the
			' same. A lone "\" becomes empty and returns False. The existence check and the
			' creation are in separate Try blocks, so a failure in either is reported and returned
			' as False instead of thrown.
			If directory.EndsWith("\") Then directory = directory.Substring(0, directory.Length - 1)
			If directory = "" Then
				___BRDebug.ExitMethod("No Directory specified (post removal of any trailing \)")
				Return False
			End If

			Try
				If System.IO.Directory.Exists(directory) Then
					___BRDebug.ExitMethod("Directory already exists")
					Return True
				End If
			Catch ex As Exception
				___BRDebug.ReportError(String.Format("checking to see if the folder '{0}' exists", directory), ex, silentMode, False)
				___BRDebug.ExitMethod()
				Return False
			End Try
			Try
				___BRDebug.Append("Need to create folder", DebugMode.Verbose, DebugIndent.None)
				' Directory.CreateDirectory also creates any parent folders that do not yet exist.
				Dim result = System.IO.Directory.CreateDirectory(directory)
				If result Is Nothing Then
					___BRDebug.ExitMethod("Really not sure what happened then, somehow a nothing was returned from CreateDirectory")
					Return False
				End If
				___BRDebug.ExitMethod("Success")
				Return True
			Catch ex As Exception
				___BRDebug.ReportError(String.Format("checking to see if the folder '{0}' exists", directory), ex, silentMode, False)
				___BRDebug.ExitMethod()
				Return False
			End Try
		End Function

	End Class
#End If

	''' <summary>
	'''     Common helper methods that are used by more than one component.
	''' </summary>
	Public Class Helpers

		Public Sub New()

		End Sub

		''' <summary>
		''' The one instance that owns a metrics watcher. The shared command handlers log through it
		''' because they have no instance of their own. It is built when the class is first used.
		''' </summary>
		Private Shared ReadOnly SharedInstance As New Helpers(True)

		''' <summary>
		''' Only an instance built with True gets an ObjectWatcher. Instances from the parameterless
		''' constructor, or with False, keep SharedMetrics as Nothing.
		''' </summary>
		Public Sub New(isSharedInstance As Boolean)
			If isSharedInstance Then
				SharedMetrics = New Metrics.ObjectWatcher(Me, False, False)
			End If
		End Sub

		Friend SharedMetrics As Metrics.ObjectWatcher

#Region "OpenUrl Command & Handler"

		''' <summary>
		''' Shared so XAML can bind to it from anywhere without creating a Helpers instance. Blank
		''' or whitespace parameters are ignored by the handler.
		''' </summary>
		Public Shared Property OpenUrlCommand As DelegateCommand(Of String) = New DelegateCommand(Of String)(AddressOf ExecuteOpenUrl)

		Public Shared Sub ExecuteOpenUrl(url As String)
			If String.IsNullOrWhiteSpace(url) Then Return
			Try
				' UseShellExecute has to be True for a URL to open in the system's default
				' handler. Without it, Process.Start treats the string as an executable path and
				' fails.
				Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
			Catch ex As Exception
				'ignore, anything blowing up here is hardly the end of the world.
			End Try
		End Sub
#End Region

		Public Shared Property OpenHelpUrlCommand As DelegateCommand(Of String) = New DelegateCommand(Of String)(AddressOf ExecuteOpenHelpUrl)

		Public Shared Sub ExecuteOpenHelpUrl(HelpUrl As String)
			If String.IsNullOrWhiteSpace(HelpUrl) Then Return
			Try
				SharedInstance.SharedMetrics.TrackEvent("OpenHelpUrl", Metrics.GetPropertiesFromPairsArray("url", HelpUrl), Nothing)
			Catch ex As Exception
				'metrics should never fail - but it may be able to during design time of it's something like Appinsights. We certainly don't want to prevent the help file opening though!
			End Try
			Try
				Process.Start(New ProcessStartInfo(HelpUrl) With {.UseShellExecute = True})
			Catch ex As Exception
				'ignore, anything blowing up here is hardly the end of the world.
			End Try
		End Sub

	End Class


	''' <summary>
	'''     Converts an integer from positive to negative or vice versa.
	''' </summary>
	Public Class NegateIntegerConverter
		Implements IValueConverter

#Region "IValueConverter Members"
		''' <summary>
		''' Flips the sign of a number for bindings, for example 12 becomes -12. Any value CInt
		''' cannot convert, including Nothing or text, gives 0 instead of an error. ConvertBack
		''' flips the sign again, so the conversion round-trips.
		''' </summary>
		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert
			Try
				Return -CInt(value)
			Catch ex As Exception
				Return 0
			End Try
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
									culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			Try
				Return -CInt(value)
			Catch ex As Exception
				Return 0
			End Try
		End Function
#End Region
	End Class

	Public Class NullableValueConverter
		Implements IValueConverter

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object _
				Implements IValueConverter.Convert
			Return value
		End Function

		''' <summary>
		''' Turns an empty text box value into Nothing, so a nullable source property gets null
		''' instead of a failed conversion. Whitespace such as " " is not empty and passes through
		''' unchanged.
		''' </summary>
		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object _
				Implements IValueConverter.ConvertBack
			If value Is Nothing Then Return Nothing
			If String.IsNullOrEmpty(value.ToString) Then
				Return Nothing
			End If
			Return value
		End Function
	End Class

	Public Class NumberHasValueConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		''' <summary>
		''' IsNumeric accepts numeric strings as well as number types, so "0" gives False and "12.5"
		''' gives True. Non-numeric input returns UnsetValue, which makes the binding use its
		''' FallbackValue.
		''' </summary>
		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert

			' Determine if incoming data is numeric.
			Dim numericResult As Boolean = IsNumeric(value)

			If numericResult = True Then

				' If value is numeric, and 0, return false.
				If CDbl(value) = 0 Then

					Return False

				Else

					' If value is numeric, and not 0, return true.
					Return True

				End If

			Else

				' If value is not numeric, return unset value.
				Return DependencyProperty.UnsetValue

			End If

		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			Throw New NotImplementedException()
		End Function

#End Region
	End Class

	Public Class NumberEqualsValueConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		''' <summary>
		''' Compares the bound number with the number in ConverterParameter, both as Double. With
		''' parameter "2", a value of 2 gives True and 3 gives False. If either side is not numeric
		''' the result is UnsetValue.
		''' </summary>
		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert
			Dim result As Object
			If Not IsNumeric(parameter) Then
				result = DependencyProperty.UnsetValue
			Else
				Dim checkValue As Double = CDbl(parameter)
				If IsNumeric(value) Then
					result = CDbl(value).Equals(checkValue)
				Else
					result = DependencyProperty.UnsetValue
				End If
			End If
			Return result
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			' Lets radio buttons pick a value: a checked button writes its own parameter back, as
			' given and not converted to a number, while an unchecked one writes 0.
			If value Is Nothing OrElse Not value.Equals(True) Then Return 0
			Return parameter
		End Function

#End Region
	End Class

	Public Class ObjectHasValueConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		''' <summary>
		''' Exact opposite of ObjectIsNothingConverter for every input.
		''' </summary>
		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert
			Return value IsNot Nothing
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			Throw New NotImplementedException()
		End Function

#End Region
	End Class

	Public Class ObjectIsNothingConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert
			Return value Is Nothing
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			Throw New NotImplementedException()
		End Function

#End Region
	End Class

	Public Class StringHasValueConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert

			' Whitespace-only text counts as empty. Non-string values always give False, which
			' makes this the exact opposite of StringIsNullOrWhiteSpaceConverter for every input.
			If TypeOf (value) Is String Then

				If String.IsNullOrWhiteSpace(CStr(value)) Then

					' String is nothing. Return false.
					Return False

				Else

					' String has some value in it. Return true.
					Return True

				End If

			Else

				' Value is not a string. Return false.
				Return False

			End If

		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			Throw New NotImplementedException()
		End Function

#End Region
	End Class

	Public Class StringIsNullOrWhiteSpaceConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		''' <summary>
		'''     returns True if the value is a string is either null or white space. e.g. all spaces.
		''' </summary>
		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert

			' Anything that is not a string, Nothing included, counts as having no text.
			If TypeOf (value) Is String Then
				Return String.IsNullOrWhiteSpace(DirectCast(value, String))
			Else
				Return True
			End If

		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
									culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			Throw New NotImplementedException()
		End Function

#End Region
	End Class

	Public Class EmptyStringToNullConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		''' <summary>
		'''     converts empty and whitespace strings to null.
		'''     any value that is not a string is returned unchanged.
		''' </summary>
		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert
			If TypeOf (value) Is String Then
				Dim s As String = DirectCast(value, String)
				Return If(String.IsNullOrWhiteSpace(s), Nothing, s)
			Else
				Return value
			End If
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
									culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			Throw New NotImplementedException()
		End Function

#End Region
	End Class

	''' <summary>
	'''     Displays a radio button value based on a true/false value pair, with optional inversion.
	''' </summary>
	Public Class BoolRadioConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		''' <summary>
		''' When True, the checked state is reversed in both directions, so one bool can drive a
		''' pair of radio buttons.
		''' </summary>
		Public Property Inverse As Boolean

		''' <summary>
		''' CBool accepts Boolean values and strings such as "True". With Inverse set, a source of
		''' True shows the button unchecked.
		''' </summary>
		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert
			Dim isChecked As Boolean = CBool(value)

			Return If(Inverse, Not isChecked, isChecked)
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
									culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			' Only a button that becomes checked writes back. An unchecked button returns Nothing,
			' and the button now checked writes True, or False when Inverse is set. This way the
			' pair never writes two conflicting values.
			If Not CBool(value) Then
				Return Nothing
			End If

			Return Not Inverse
		End Function

#End Region
	End Class

	Public Class UtcToLocalDateTimeConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		''' <summary>
		'''     Converts a UTC DateTime to a Local DateTime and back again. Returns null if given null. Returns
		'''     DependencyProperty.UnsetValue if string cannot be parsed into DateTime.
		''' </summary>
		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert
			If value Is Nothing Then
				Return Nothing
			End If
			Dim dt As DateTime
			Try
				' The parsed value is marked as UTC no matter what kind Parse gave it, then
				' shifted to the machine's zone. For example, 10:00 shows as 12:00 on a UTC+2
				' machine. Parse uses the current culture, and unparseable text gives UnsetValue.
				dt = DateTime.SpecifyKind(DateTime.Parse(value.ToString), DateTimeKind.Utc)
				Return dt.ToLocalTime
			Catch ex As Exception
				Return DependencyProperty.UnsetValue
			End Try
		End Function

		''' <summary>
		'''     see Convert description
		''' </summary>
		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
									culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			If value Is Nothing Then
				Return Nothing
			End If
			Dim dt As DateTime
			Try
				' Mirror of Convert: the edited value is taken as local time and shifted back to
				' UTC before it reaches the source.
				dt = DateTime.SpecifyKind(DateTime.Parse(value.ToString), DateTimeKind.Local)
				Return dt.ToUniversalTime
			Catch ex As Exception
				Return DependencyProperty.UnsetValue
			End Try
		End Function

#End Region
	End Class

	''' <summary>
	'''     Convert a Boolean to a double indicating a parameter passed or zero.
	''' </summary>
	<ValueConversion(GetType(Boolean), GetType(Double))>
	Public Class BoolToDoubleConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert
			Try
				' Parsing the parameter with the invariant culture means "0.5" reads as one half
				' on any locale. With parameter "24", True gives 24.0 and False gives 0.0. A
				' parameter that is not a number, or a value that is not a bool, gives UnsetValue.
				Return If(CBool(value), System.Convert.ToDouble(parameter, CultureInfo.InvariantCulture), 0.0R)
			Catch ex As Exception
				Return _
					DependencyProperty.UnsetValue
			End Try
		End Function

		' No need to implement converting back on a one-way binding
		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
									culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			Return Nothing
		End Function

#End Region
	End Class

	Public Class ColorToSolidColorBrushConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert
			' Nothing passes through so an unset colour leaves the brush unset. Any other value
			' must be a Color.
			Return If(value Is Nothing, value, New SolidColorBrush(DirectCast(value, Color)))
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
									culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			Dim brush = TryCast(value, SolidColorBrush)
			Return If(brush IsNot Nothing, brush.Color, value)
		End Function

#End Region
	End Class

	Public Class ColorToSolidColorBrushWithAlphaConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert
			If value Is Nothing Then
				Return Nothing
			End If

			Dim v As Color = DirectCast(value, Color)
			Dim alpha As Double = 0

			' The parameter is an opacity fraction from 0 to 1, read in the current culture. For
			' example, "0.5" gives 255 × 0.5 = 127.5, which VB rounds to even as 128. A missing,
			' unparseable or out-of-range parameter keeps the colour's own alpha.
			If parameter IsNot Nothing AndAlso Double.TryParse(parameter, alpha) AndAlso alpha >= 0 AndAlso alpha <= 1 Then
				v.A = 255 * alpha
			End If

			Return New SolidColorBrush(v)
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
									culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			Dim brush = TryCast(value, SolidColorBrush)
			Return If(brush IsNot Nothing, brush.Color, value)
		End Function

#End Region
	End Class

	Friend Class PrefixValueConverter
		Implements IValueConverter

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object _
				Implements IValueConverter.Convert
			' Truncates text to a number of leading characters given by the parameter. Blank input
			' gives Nothing.
			If String.IsNullOrWhiteSpace(value) Then
				Return Nothing
			End If
			Dim v As String = value.ToString
			Dim l As Integer
			If parameter Is Nothing OrElse Not Integer.TryParse(parameter.ToString, l) Then
				Return v 'if the parameter cannot be parsed as an int, just return the whole string.
			End If
			' With parameter "3", "Hello" gives "Hel", while "Hi" is shorter than the limit and
			' comes back whole.
			Return If(v.Length <= l, v, v.Substring(0, l))
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object _
				Implements IValueConverter.ConvertBack
			Throw New NotSupportedException()
		End Function
	End Class

	Public Class ColorToMonochromeSolidColorBrushConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		''' <summary>
		'''     Converts a colour into a monochrome SolidColorBrush with the equivalent brightness.
		''' </summary>
		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert

			If Not TypeOf (value) Is Color Then
				Return value
			End If

			Dim c = DirectCast(value, Color)
			' Brightness is the plain average of the three channels, with alpha kept. For example,
			' R=10, G=20, B=31 gives 61 / 3 = 20.33, so CInt makes every channel 20.
			Dim v As Integer = CInt((CInt(c.R) + CInt(c.G) + CInt(c.B)) / 3.0)
			Dim newColor As Color
			newColor.R = v
			newColor.G = v
			newColor.B = v
			newColor.A = c.A
			Return New SolidColorBrush(newColor)
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
									culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			' The grey brush cannot be turned back into the original colour, so the value is
			' handed back untouched.
			Return value
		End Function

#End Region
	End Class

	Public Class TimeSpanToMinsConverter
		Implements IValueConverter

		''' <summary>
		''' Converts a timespan to a string representing the minutes in the span
		''' </summary>
		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object _
				Implements IValueConverter.Convert
			Dim ts As TimeSpan
			' The value is formatted as text and re-parsed, so both TimeSpan values and strings
			' such as "01:30:00" are accepted. Text that does not parse gives UnsetValue.
			If TimeSpan.TryParse(value.ToString, ts) Then
				' Whole total minutes, so "01:30:00" gives 90, and ConvertBack of 90 gives 01:30:00.
				Return CLng(Math.Truncate(ts.TotalMinutes))
			Else
				Return DependencyProperty.UnsetValue
			End If
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object _
				Implements IValueConverter.ConvertBack
			' The value is read as whole minutes through CInt, so a fractional entry is rounded
			' before it becomes a TimeSpan.
			Return TimeSpan.FromMinutes(CInt(value))
		End Function
	End Class

	''' <summary>
	'''     Converts a byte array to an ImageSource for image binding.
	''' </summary>
	Public Class ByteArrayToImageSourceConverter
		Implements IValueConverter

#Region "IValueConverter Members"

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) _
				As Object Implements IValueConverter.Convert
			Dim byteArray = TryCast(value, Byte())

			If byteArray Is Nothing OrElse byteArray.Length = 0 Then
				Return Nothing
			End If

			Try
				Using memory = New MemoryStream(byteArray)
					Dim image = New BitmapImage()
					image.BeginInit()
					' OnLoad makes EndInit read the whole stream at once. That is what lets the
					' Using block close the MemoryStream while the image stays usable.
					image.CacheOption = BitmapCacheOption.OnLoad
					image.StreamSource = memory
					image.EndInit()
					' Freezing makes the bitmap read-only, so it can be used from threads other
					' than the one that built it. Bytes that are not a readable image end in the
					' Catch and give Nothing.
					image.Freeze()

					Return image
				End Using
			Catch ex As Exception
				Return Nothing
			End Try
		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
									culture As CultureInfo) _
				As Object Implements IValueConverter.ConvertBack
			Throw New NotImplementedException()
		End Function

#End Region
	End Class
End Namespace
