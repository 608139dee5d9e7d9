Imports System.Globalization

Public Module CommonMethods
  ''' <summary>
  ''' Holds a culture name such as en-GB. Nothing or empty means the current culture is used
  ''' instead.
  ''' </summary>
  Public CommonDefaultCultureCodeOverride As String

  <System.Runtime.CompilerServices.Extension()>
  Public Function IsSuccess(boolResult As BooleanResult) As Boolean
    ' A missing result counts as failure, so callers can test it without checking for Nothing
    ' first.
    If boolResult Is Nothing Then Return False
    Return boolResult.Result
  End Function

  ''' <summary>
  ''' String.Format with this text as the format.
  ''' </summary>
  <System.Runtime.CompilerServices.Extension()>
  Public Function FormatString(format As String, ParamArray args As Object()) As String
    Return String.Format(format, args)
  End Function

  Public Function GetCurrencyFromCulture() As CurrencyEnum
    If CommonDefaultCultureCodeOverride > "" Then
      Return GetCurrencyFromCulture(CommonDefaultCultureCodeOverride)
    Else
      Return GetCurrencyFromCulture(Nothing)
    End If
  End Function

  Public Function GetCurrencyFromCulture(cultureName As String) As CurrencyEnum
    Dim region As RegionInfo = Nothing
    ' A blank argument falls back to the override, so both overloads honour it.
    If String.IsNullOrWhiteSpace(cultureName) Then cultureName = CommonDefaultCultureCodeOverride
    If cultureName > "" Then
      Try
        region = New RegionInfo(cultureName)
      Catch ex As Exception
        ' An unrecognised culture name gives Pound straight away, without trying the current
        ' culture.
        Return CurrencyEnum.Pound
      End Try
    End If
    If region Is Nothing Then
      Try
        region = New RegionInfo(System.Globalization.CultureInfo.CurrentUICulture.Name)
      Catch
        ' Catches an exception that is thrown when the current user locale is 'invariant culture'
        region = New RegionInfo(System.Globalization.CultureInfo.CurrentCulture.Name)
      End Try
    End If
    ' For example, sv-SE gives currency SEK and so Krona, and de-DE gives EUR and so Euro. The
    ' four Nordic codes all map to Krona, and any currency not listed here gives Pound.
    Select Case region.ISOCurrencySymbol.ToUpperInvariant
      Case "GBP" : Return CurrencyEnum.Pound
      Case "EUR" : Return CurrencyEnum.Euro
      Case "USD" : Return CurrencyEnum.USDollar
      Case "AUD" : Return CurrencyEnum.AustralianDollar
      Case "CAD" : Return CurrencyEnum.CanadianDollar
      Case "HKD" : Return CurrencyEnum.HongKongDollar
      Case "JPY" : Return CurrencyEnum.JapaneseYen
      Case "KRW" : Return CurrencyEnum.KoreanWon
      Case "SEK", "NOK", "DKK", "ISK" : Return CurrencyEnum.Krona
      Case "RUB" : Return CurrencyEnum.Ruble
      Case "INR" : Return CurrencyEnum.Rupee
      Case "ILS" : Return CurrencyEnum.Shekel
      Case "CHF" : Return CurrencyEnum.SwissFranc
      Case "TRY" : Return CurrencyEnum.TurkishLira
      Case Else : Return CurrencyEnum.Pound
    End Select
  End Function

End Module
