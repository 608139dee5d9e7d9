Imports GaldeLio.MyriadPlayoutCore6
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Global.GaldeLio
Public Class Helpers


    ''' <summary>
    ''' Created when Helpers is first used. It is the only instance whose SharedMetrics is set, and
    ''' the help command below tracks through it.
    ''' </summary>
    Private Shared ReadOnly SharedInstance As New Helpers(isSharedInstance:=True)
    Friend SharedMetrics As Common6.Metrics.ObjectWatcher


#Region "Constructors"
    Sub New() 'just in case the compiler needs an implicit default one (MEF, XAML, etc)
        'REQUIRED: Common6.vb, Workspace.vb, UXInfo.vb, and several <Code> datatypes don't have local metrics watchers and use the central Helpers.SharedMetrics to track things
        ' so equally, (like the Common6 shared metrics), just if ANY code in this namespace tries to export metrics, it should automatically include the shared instance watcher.
        '
        ' However, we don't want to hook up the Shared instance of the watcher to itself, that leads down the infinite recursion path
        ' So, we only setup the SharedMetrics for the SharedInstance, all other player instances leave it Nothing, so if any code uses ithinking it's the shared instance, when it's not, BOOM NRE
    End Sub

    ''' <summary>
    ''' Passing True creates the metrics watcher for this instance. False leaves SharedMetrics
    ''' Nothing, as the parameterless constructor does.
    ''' </summary>
    Sub New(ByVal isSharedInstance As Boolean)
        If isSharedInstance Then SharedMetrics = New Common6.Metrics.ObjectWatcher(Me, False, False)
    End Sub
#End Region

#Region "Open Url's (useful for displaying help or suport websites)"
    ''' <summary>
    ''' No CanExecute is given, so the command is always enabled. Blank URLs are ignored.
    ''' </summary>
    Public Shared Property OpenUrlCommand As Prism.Commands.DelegateCommand(Of String) = New Prism.Commands.DelegateCommand(Of String)(AddressOf ExecuteOpenUrl)

    Public Shared Sub ExecuteOpenUrl(url As String)
        If Not String.IsNullOrWhiteSpace(url) Then
            Try
                ' On .NET Framework, Process.Start with a single string goes through the shell, so
                ' a URL opens in the default browser. Any failure is swallowed.
                Process.Start(url)
            Catch ex As Exception
                'do nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the Help Url in the default browser and logs a '<see cref="Common6.Metrics.SharedMetrics.TrackEvent">Help Opened</see>' metrics event
    ''' </summary>
    ''' <remarks>Can be called from code, or be data-bound to a <see cref="Prism.Commands.DelegateCommand"/></remarks>
    Public Shared Property OpenHelpUrlCommand As Prism.Commands.DelegateCommand(Of String) = New Prism.Commands.DelegateCommand(Of String)(AddressOf ExecuteOpenHelpUrl)


    ''' <summary>
    ''' Opens the Help Url in the default browser and logs a '<see cref="Common6.Metrics.SharedMetrics.TrackEvent">Help Opened</see>' metrics event
    ''' </summary>
    ''' <remarks>Called from <seealso cref="OpenHelpUrlCommand"/></remarks>
    Public Shared Sub ExecuteOpenHelpUrl(HelpUrl As String)
        If Not String.IsNullOrWhiteSpace(HelpUrl) Then
            Try
                ' Tracking runs in its own Try before opening, so a metrics failure never stops
                ' the link from opening.
                SharedInstance.SharedMetrics.TrackEvent("OpenHelpUrl", Common6.Metrics.GetPropertiesFromPairsArray("url", HelpUrl), Nothing)
            Catch ex As Exception
                'do nothing
            End Try
            Try
                Process.Start(HelpUrl)
            Catch ex As Exception
                'do nothing
            End Try
        End If
    End Sub
#End Region


End Class
''' <summary>
''' Converts an integer into a negated integer
''' </summary>
Public Class NegateIntegerConverter
    Implements IValueConverter

    ''' <summary>
    ''' The implicit Integer conversion accepts numeric strings and rounds fractions, and Nothing
    ''' becomes 0. Anything unconvertible returns 0, as does negating Integer.MinValue, because that
    ''' overflows. Example: "7" gives -7.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            Dim currentValue As Integer = value
            Return -1 * currentValue
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Negation is its own inverse, so ConvertBack repeats Convert.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            Dim currentValue As Integer = value
            Return -1 * currentValue
        Catch
            Return 0
        End Try
    End Function
End Class


''' <summary>
''' For when binding to a Nullable(Of ValueType), null converted to null and value converted toback (no fancy conversion from string)
''' </summary>
''' <remarks>by default, wpf fails to convert a null back to a nullable, and for no apparent reason considers it a conversion error and remains unchanged, leaving the previous value</remarks>
Public Class NullableValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return value
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Only Nothing and the empty string map to Nothing. Whitespace such as " " goes back as
        ' is, and other values go back unconverted.
        If value Is Nothing OrElse String.IsNullOrEmpty(value.ToString()) Then Return Nothing 'goes to nothing
        Return value 'goes back unconverted
    End Function

End Class


''' <summary>
''' Used to trigger a visibility in cases where you need to check if a numeric value is not zero
''' </summary>
Public Class NumberHasValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

        ' IsNumeric also accepts numeric strings, so "0" gives False and "1.5" gives True. Nothing
        ' and non-numeric values give UnsetValue, which lets the binding use its fallback.
        If IsNumeric(value) Then
            If CDbl(value) = 0 Then
                Return False
            Else
                Return True
            End If
        Else
            Return DependencyProperty.UnsetValue
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' Used to trigger a visibility in cases where you need to know if a numeric value is equal to the ConverterParameter (not IsNumeric(value))
''' </summary>
Public Class NumberEqualsValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If Not IsNumeric(parameter) Then
            Return DependencyProperty.UnsetValue
        Else
            ' The comparison is exact on Doubles. Value 2 with parameter "2" gives True, but a
            ' computed 0.1 + 0.2 against "0.3" gives False.
            Dim pdbl As Double = CDbl(parameter)
            If IsNumeric(value) Then
                Return CDbl(value).Equals(pdbl)
            Else
                Return DependencyProperty.UnsetValue
            End If
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' True returns the parameter unconverted, so a string parameter from XAML goes back as a
        ' string. Anything else returns Integer 0.
        If value.Equals(True) Then
            Return parameter
        Else
            Return 0
        End If
    End Function
End Class

''' <summary>
''' A simple nothing check object == nothing is converted to true
''' </summary>
Public Class ObjectHasValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return value IsNot Nothing
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' A simple nothing check object is nothing is converted to true
''' </summary>
Public Class ObjectIsNothingConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return value Is Nothing
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' True if the string is not null or whitespace
''' </summary>
Public Class StringHasValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Non-strings, including Nothing, give False here. StringIsNullOrWhiteSpaceConverter gives
        ' True for them, so the two always give opposite results.
        If TypeOf (value) Is String Then
            If String.IsNullOrWhiteSpace(value) Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' Transforms a string into true if it IS null, empty, or only whitespace, or if object is not a string
''' </summary>
Public Class StringIsNullOrWhiteSpaceConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If TypeOf (value) Is String Then
            Return String.IsNullOrWhiteSpace(value)
        Else
            Return True
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' Transforms a string into Nothing if it IS null, empty, or only whitespace
''' </summary>
Public Class EmptyStringToNullConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Non-strings pass through unchanged, and a non-blank string is returned without trimming.
        If TypeOf (value) Is String Then
            Dim s As String = value
            If String.IsNullOrWhiteSpace(s) Then
                Return Nothing
            Else
                Return s
            End If
        Else
            Return value
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' Causes one RadioButton being checked to check all, or uncheck all RadioButtons in a set of binding one bool to the checked state and using a shared Property
''' </summary>
''' <remarks>Convert back does NOT work (I think because we're binding by simple property change), so if you want it to be un flipped (checked behaviour keeps true state and unchecked behaviour flips the state, set true)</remarks>
Public Class BoolRadioConverter
    Implements IValueConverter

    Public Property Inverse As Boolean

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' CBool treats Nothing as False and accepts the strings "True" and "False".
        Dim bval = CBool(value)
        If Inverse Then bval = Not bval
        Return bval
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Unchecking sends Nothing back. Checking always sends Not Inverse whatever the value, so
        ' with Inverse True a checked button writes False.
        If Not CBool(value) Then Return Nothing 'Not interested in registering unchecking of everybutme ones
        'WOULD BE having to run this backwards...  so not sure if it should be (value as Boolean Not Inverse) or (value As Boolean Inverse)
        Return Not Inverse
    End Function
End Class

Public Class UtcToLocalDateTimeConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then Return Nothing
        Try
            ' The input is parsed from its string form with the current thread culture, not the
            ' culture argument. SpecifyKind only relabels the time, so 12:00 is taken as 12:00 UTC
            ' and shown as 14:00 at UTC+2. Unparseable text gives UnsetValue.
            Return DateTime.SpecifyKind(DateTime.Parse(value.ToString), DateTimeKind.Utc).ToLocalTime
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        If value Is Nothing Then Return Nothing
        Try
            ' The reverse relabels the parsed time as local before converting, so 14:00 at UTC+2
            ' goes back as 12:00 UTC.
            Return DateTime.SpecifyKind(DateTime.Parse(value.ToString), DateTimeKind.Local).ToUniversalTime
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function
End Class

End Namespace
