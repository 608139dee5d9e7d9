Imports System.Windows
Imports System.Globalization
Imports System

Namespace Converters
	''' <summary>
	''' Both value and parameter are cast to String and parsed with invariant culture, so decimals
	''' need a dot, as in "0.5".
	''' </summary>
	Public Class LessThanConverter
		Inherits ValueConverterBase(Of LessThanConverter)

		#Region "Methods"

		' Tests to the left value parameter is less than the right parameter.
		Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
			Try
				' A cast or parse failure gives UnsetValue rather than False. This includes
				' Nothing and empty text.
				Dim valueDouble As Double = Double.Parse(CType(value, String), CultureInfo.InvariantCulture)
				Dim parameterDouble As Double = Double.Parse(CType(parameter, String), CultureInfo.InvariantCulture)

				' Example: value "3" with parameter "3" gives False here and True from
				' LessThanEqualConverter.
				Return valueDouble < parameterDouble

			Catch ex As Exception
				Return DependencyProperty.UnsetValue
			End Try
		End Function

		#End Region
	End Class

	''' <summary>
	''' Same parsing rules as LessThanConverter.
	''' </summary>
	Public Class LessThanEqualConverter
		Inherits ValueConverterBase(Of LessThanEqualConverter)

		#Region "Methods"

		' Tests to the left value parameter is less than or equal to the right parameter.
		Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
			Try
				Dim valueDouble As Double = Double.Parse(CType(value, String), CultureInfo.InvariantCulture)
				Dim parameterDouble As Double = Double.Parse(CType(parameter, String), CultureInfo.InvariantCulture)

				Return valueDouble <= parameterDouble

			Catch ex As Exception
				Return DependencyProperty.UnsetValue
			End Try
		End Function

		#End Region
	End Class

	''' <summary>
	''' Same parsing rules as LessThanConverter; equal values give False.
	''' </summary>
	Public Class GreaterThanConverter
		Inherits ValueConverterBase(Of GreaterThanConverter)

		#Region "Methods"

		' Tests if left value parameter is greater than the right parameter.

		Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
			Try
				Dim valueDouble As Double = Double.Parse(CType(value, String), CultureInfo.InvariantCulture)
				Dim parameterDouble As Double = Double.Parse(CType(parameter, String), CultureInfo.InvariantCulture)

				Return valueDouble > parameterDouble

			Catch ex As Exception
				Return DependencyProperty.UnsetValue
			End Try
		End Function

		#End Region
	End Class

	''' <summary>
	''' Same parsing rules as LessThanConverter; equal values give True.
	''' </summary>
	Public Class GreaterThanEqualConverter
		Inherits ValueConverterBase(Of GreaterThanEqualConverter)

		#Region "Methods"

		' Tests if left value parameter is greater than or equal to  the right parameter.
		Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
			Try
				Dim valueDouble As Double = Double.Parse(CType(value, String), CultureInfo.InvariantCulture)
				Dim parameterDouble As Double = Double.Parse(CType(parameter, String), CultureInfo.InvariantCulture)

				Return valueDouble >= parameterDouble

			Catch ex As Exception
                ' Bugfix 14535: Exception is thrown when trying to cast to Double a empty String 
                ' from the View (XAML code) (like ListType in the Popular Tracks view and StorageType in the Storage view)
                Return DependencyProperty.UnsetValue
            End Try
        End Function

#End Region

    End Class

End Namespace
