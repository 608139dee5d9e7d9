' Extension helpers for moving settings values between XML and typed values. The read side
' (ReadXmlValue for a direct child, ReadSettingFromXml for an XPath location) finds an element and
' converts its text by the type asked for. It falls back to the caller's default when the input is
' missing, the element is absent or conversion throws. The write side (the ToXElement family)
' builds single elements, returning Nothing when there is nothing worth writing, and the read
' branches parse the text forms these writers produce. The remaining helpers find or create
' children, match names while ignoring namespaces, strip control characters and extract inner
' markup.
Imports GaldeLio.MyriadSchedule6
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.XPath

Namespace Global.GaldeLio.Common6
Public Module XmlFn
    <Extension()>
    Public Function ReadXmlValue(parent As XElement, valueName As XName, defaultValue As String) As String
        If parent Is Nothing Then
            Return defaultValue
        End If

        Try
            Dim result = parent.Element(valueName)
            If result Is Nothing Then
                Return defaultValue
            End If
            Return result.Value
        Catch ex As Exception
        End Try
        Return defaultValue
    End Function


    <Extension()>
    Public Function ReadXmlValue(Of T As Structure)(parent As XElement, valueName As XName, defaultValue As T) As T
        If parent Is Nothing Then
            Return defaultValue
        End If

        Try
            Dim result = parent.Element(valueName)
            If result Is Nothing Then
                Return defaultValue
            End If

            ' Enum
            If GetType(T).IsEnum Then
                ' Only supplies a zeroed variable for TryParse to fill; its starting value is
                ' never returned.
                Dim outValue = Activator.CreateInstance(Of T)()
                ' Case-insensitive, so "medium" matches a member named Medium; unparseable text
                ' returns defaultValue rather than the zero value.
                If [Enum].TryParse(result.Value, True, outValue) Then
                    Return outValue
                Else
                    Return defaultValue
                End If
            End If
            ' TimeSpan
            If GetType(T) Is GetType(TimeSpan) Then
                ' TimeSpanConverter accepts the "c" form that ToXElement writes, so "1.02:00:00"
                ' reads back as one day and two hours.
                Dim outValue As T = DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(result.Value), T)
                Return outValue
            End If
            ' Guid
            If GetType(T) Is GetType(Guid) Then
                Dim outValue As T = DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(result.Value), T)
                Return outValue
            End If

            If GetType(T) Is GetType(System.Windows.Media.Color) Then
                ' ColorConverter returns Object, hence the cast; "#FFFF0000" gives opaque red, and
                ' bad text throws into the catch.
                Dim outValue As T = DirectCast(System.Windows.Media.ColorConverter.ConvertFromString(result.Value), T)
                Return outValue
            End If
            If GetType(T) Is GetType(System.Windows.Thickness) Then
                Dim outValue As T = DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(result.Value), T)
                Return outValue
            End If

            If GetType(T) Is GetType(System.Windows.GridLength) Then
                Dim outValue As T = DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(result.Value), T)
                Return outValue
            End If

            If GetType(T) Is GetType(Integer) Then
                ' An empty Integer element yields 0 rather than defaultValue, and the text "0" is
                ' written back into the element, so the caller's tree is changed.
                If String.IsNullOrWhiteSpace(result.Value) Then result.Value = "0"
                Return CTypeDynamic(Of T)(result.Value)
            End If

            'other
            Return FromXmlText(Of T)(result.Value)
        Catch ex As Exception
        End Try
        Return defaultValue
    End Function


    ' ToXElement writes Double, Decimal and Single in the invariant form, so they are read back
    ' the same way; every other type goes through Visual Basic conversion rules.
    Private Function FromXmlText(Of T)(text As String) As T
        ' Without the invariant culture, "1.5" could be misread under a culture that uses a comma
        ' as decimal separator.
        If GetType(T) Is GetType(Double) OrElse GetType(T) Is GetType(Decimal) OrElse GetType(T) Is GetType(Single) Then
            Return DirectCast(Convert.ChangeType(text, GetType(T), System.Globalization.CultureInfo.InvariantCulture), T)
        End If
        Return CTypeDynamic(Of T)(text)
    End Function

    '===== Loading settings from XML ========================================

    <Extension()>
    Public Function ReadSettingFromXml(Of T As Structure)(settingsXml As XDocument, settingPath As String, defaultValue As T) As T
        If settingsXml Is Nothing Then
            Return defaultValue
        End If

        Try
            ' A document without a root throws here, which the catch turns into defaultValue.
            Dim result = settingsXml.Root.XPathSelectElement(settingPath)

            If result Is Nothing Then
                Return defaultValue
            End If

            ' Enum
            If (GetType(T).IsEnum) Then
                Dim outVal = Activator.CreateInstance(Of T)()
                If [Enum].TryParse(result.Value, True, outVal) Then
                    Return outVal
                Else
                    Return defaultValue
                End If
            End If
            ' TimeSpan
            If GetType(T) Is GetType(TimeSpan) Then
                Dim outVal As T = DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(result.Value), T)
                Return outVal
            End If
            ' Guid
            If GetType(T) Is GetType(Guid) Then
                Dim outVal As T = DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(result.Value), T)
                Return outVal
            End If

            If GetType(T) Is GetType(Windows.Media.Color) Then
                Dim outValue As T = DirectCast(Windows.Media.ColorConverter.ConvertFromString(result.Value), T)
                Return outValue
            End If

            'other
            Return FromXmlText(Of T)(result.Value)
        Catch ex As Exception
        End Try
        Return defaultValue
    End Function

    <Extension()>
    Public Function ReadSettingFromXml(Of T As Structure)(settingsXml As XElement, settingPath As String, defaultValue As T) As T
        If settingsXml Is Nothing Then
            Return defaultValue
        End If

        Try
            Dim result = settingsXml.XPathSelectElement(settingPath)

            If result Is Nothing Then
                Return defaultValue
            End If

            ' Enum
            If (GetType(T).IsEnum) Then
                Dim outVal = Activator.CreateInstance(Of T)()
                If [Enum].TryParse(result.Value, True, outVal) Then
                    Return outVal
                Else
                    Return defaultValue
                End If
            End If
            ' TimeSpan
            If GetType(T) Is GetType(TimeSpan) Then
                Dim outVal As T = DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(result.Value), T)
                Return outVal
            End If
            ' Guid
            If GetType(T) Is GetType(Guid) Then
                Dim outVal As T = DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(result.Value), T)
                Return outVal
            End If

            If GetType(T) Is GetType(Windows.Media.Color) Then
                ' Blank color text returns defaultValue directly instead of relying on the
                ' converter throwing.
                If String.IsNullOrWhiteSpace(result.Value) Then Return defaultValue
                Dim outValue As T = DirectCast(Windows.Media.ColorConverter.ConvertFromString(result.Value), T)
                Return outValue
            End If

            If GetType(T) Is GetType(Integer) Then
                ' Same side effect as in ReadXmlValue: a blank Integer element is rewritten to "0"
                ' in the tree and read as 0.
                If String.IsNullOrWhiteSpace(result.Value) Then result.Value = "0"
                Return CTypeDynamic(Of T)(result.Value)
            End If

            'other
            Return FromXmlText(Of T)(result.Value)
        Catch ex As Exception
        End Try
        Return defaultValue
    End Function

    <Extension()>
    Public Function ReadSettingFromXml(settingsXml As XDocument, settingPath As String, defaultValue As String) As String
        If settingsXml Is Nothing Then
            Return defaultValue
        End If

        Try
            Dim result = settingsXml.Root.XPathSelectElement(settingPath)

            If result Is Nothing Then
                Return defaultValue
            End If

            'other
            Return CTypeDynamic(Of String)(result.Value)
        Catch ex As Exception
        End Try
        Return defaultValue
    End Function

    <Extension()>
    Public Function ReadSettingFromXml(settingsXml As XElement, settingPath As String, defaultValue As String) As String
        If settingsXml Is Nothing Then
            Return defaultValue
        End If

        Try
            Dim result = settingsXml.XPathSelectElement(settingPath)

            If result Is Nothing Then
                Return defaultValue
            End If

            'other
            Return CTypeDynamic(Of String)(result.Value)
        Catch ex As Exception
        End Try
        Return defaultValue
    End Function

    <Extension()>
    Public Function GetOrCreateElement(source As XElement, nodeName As XName) As XElement
        If source Is Nothing Then
            Return Nothing
        End If
        ' Only direct children count, and with several matches the first in document order wins.
        Dim newElement = source.Elements(nodeName).FirstOrDefault()
        If newElement Is Nothing Then
            newElement = New XElement(nodeName)
            source.Add(newElement)
        End If
        Return newElement
    End Function


    ' query elements regardless of namespace
    <Extension()>
    Public Function ElementsAnyNs(Of T As XContainer)(ByVal source As IEnumerable(Of T), ByVal localName As String) As IEnumerable(Of XElement)
        Return source.Elements().Where(Function(e) e.Name.LocalName = localName)
    End Function
    ' query element regardless of namespace
    <Extension()>
    Public Function ElementAnyNs(Of T As XContainer)(ByVal source As IEnumerable(Of T), ByVal localName As String) As XElement
        ' Returns Nothing when no child of any container in source has the local name.
        Return source.Elements().Where(Function(e) e.Name.LocalName = localName).FirstOrDefault()
    End Function

    <Extension()>
    Public Function ElementsAnyNs(ByVal source As XElement, ByVal localName As String) As IEnumerable(Of XElement)
        ' Single-element form: only direct children of source are checked, so "Item" matches both
        ' <Item> and <x:Item> but not grandchildren.
        Return source.Elements().Where(Function(e) e.Name.LocalName = localName)
    End Function

    <Extension()>
    Public Function ElementAnyNs(ByVal source As XElement, ByVal localName As String) As XElement
        Return source.Elements().Where(Function(e) e.Name.LocalName = localName).FirstOrDefault()
    End Function


    <Extension()>
    Public Function ToXElement(value As Boolean, nodeName As XName) As XElement
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then
            Return Nothing
        End If
        ' The XElement constructor writes Booleans in XML form, "true" or "false".
        Return New XElement(nodeName, value)
    End Function
    ' Integers
    <Extension()>
    Public Function ToXElement(value As Integer, nodeName As XName) As XElement
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then
            Return Nothing
        End If
        Return New XElement(nodeName, value)
    End Function

    ' decimals
    <Extension()>
    Public Function ToXElement(value As Decimal, nodeName As XName) As XElement
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then
            Return Nothing
        End If
        Return New XElement(nodeName, value)
    End Function

    ' shorts
    <Extension()>
    Public Function ToXElement(value As Short, nodeName As XName) As XElement
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then
            Return Nothing
        End If
        Return New XElement(nodeName, value)
    End Function

    ' single
    <Extension()>
    Public Function ToXElement(value As Single, nodeName As XName) As XElement
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then
            Return Nothing
        End If
        Return New XElement(nodeName, value)
    End Function

    ' doubles
    <Extension()>
    Public Function ToXElement(value As Double, nodeName As XName) As XElement
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then
            Return Nothing
        End If
        Return New XElement(nodeName, value)
    End Function

    ' timespans
    <Extension()>
    Public Function ToXElement(value As TimeSpan, nodeName As XName) As XElement
        ' Only a null name is checked here; the "c" format writes days.hh:mm:ss[.fffffff], which
        ' the TimeSpan read branches parse.
        If nodeName Is Nothing Then
            Return Nothing
        End If
        Return New XElement(nodeName, value.ToString("c"))
    End Function

    ' datetimes
    <Extension()>
    Public Function ToXElement(value As DateTime, nodeName As XName) As XElement
        ' Nothing for a DateTime is its default value, DateTime.MinValue, so that value is never
        ' written.
        If value = Nothing Then
            Return Nothing
        End If

        ' Utc mode converts local times to UTC and writes them with a trailing Z.
        Return New XElement(nodeName, Xml.XmlConvert.ToString(value, XmlDateTimeSerializationMode.Utc))
    End Function

    <Extension()>
    Public Function ToXElement(value As Windows.Thickness, nodeName As XName) As XElement
        ' These WPF structures are written with ToString, and the read branches turn the text back
        ' with the matching TypeConverter.
        Return New XElement(nodeName, value.ToString())
    End Function

    <Extension()>
    Public Function ToXElement(value As Windows.GridLength, nodeName As XName) As XElement
        Return New XElement(nodeName, value.ToString())
    End Function

    <Extension()>
    Public Function ToXElement(value As Windows.Media.Color, nodeName As XName) As XElement
        ' Color.ToString gives "#AARRGGBB", for example "#FFFF0000", which ColorConverter parses
        ' when reading.
        Return New XElement(nodeName, value.ToString())
    End Function

    <Extension()>
    Public Function ToXElement(value As Windows.Media.Color?, nodeName As XName) As XElement
        ' A nullable without a value produces no element, so Add skips it.
        If (value.HasValue = False) Then Return Nothing
        Return New XElement(nodeName, value.ToString())
    End Function

    <Extension()>
    Public Function ToXElement(value As Windows.Media.Brush, nodeName As XName) As XElement
        ' A null brush produces no element; otherwise its ToString text is stored.
        If (value Is Nothing) Then Return Nothing
        Return New XElement(nodeName, value.ToString())
    End Function

    ' Any string value does not contain non-printable control characters
    <Extension()>
    Public Function StripUnicodeCharacters(inputValue As String) As String
        ' Null, empty or whitespace-only input all become "", so callers never get Nothing.
        If String.IsNullOrWhiteSpace(inputValue) Then Return ""
        Dim newString As String = inputValue
        Return New String(newString.Where(Function(c)
                                              ' CR and LF are kept so line breaks survive; every
                                              ' other control character, tab included, is dropped,
                                              ' so "a<tab>b" becomes "ab".
                                              If (c = vbCr) OrElse (c = vbLf) Then Return True
                                              Return Not Char.IsControl(c)
                                          End Function).ToArray)
    End Function

    ' Strings in XElements
    <Extension()>
    Public Function ToXElement(value As String, nodeName As XName) As XElement
        ' Whitespace-only strings produce no element, so Add skips them; text left empty after
        ' stripping still produces an empty element.
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        value = StripUnicodeCharacters(value)
        Return New XElement(nodeName, value)
    End Function

    ' Strings in XElements
    <Extension()>
    Public Function ToXElement(value As String, nodeName As XName, ParamArray attributes As XAttribute()) As XElement
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        value = StripUnicodeCharacters(value)
        Dim newElement As New XElement(nodeName, value)
        ' The element is new and has no attributes yet, so this just adds the given ones.
        newElement.ReplaceAttributes(attributes)
        Return newElement
    End Function

    ' Strings in XElements
    <Extension()>
    Public Function ToXElementCData(value As String, nodeName As XName) As XElement
        ' Same blank and stripping rules as ToXElement, but the text is kept in a CDATA section,
        ' so markup characters are not escaped.
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        value = StripUnicodeCharacters(value)
        Return New XElement(nodeName, New XCData(value))
    End Function

    ' Strings in XElements
    <Extension()>
    Public Function ToXElementCData(value As String, nodeName As XName, ParamArray attributes As XAttribute()) As XElement
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        value = StripUnicodeCharacters(value)
        Dim newElement As New XElement(nodeName, New XCData(value))
        newElement.ReplaceAttributes(attributes)
        Return newElement
    End Function

    ' Enums in XElements
    <Extension()>
    Public Function ToXElement(value As [Enum], nodeName As XName) As XElement
        ' Read back by the Enum branches above, which parse with TryParse ignoring case and fall
        ' back to the default when the text is not accepted.
        Return New XElement(nodeName, value.EnumName)
    End Function



    <Extension()>
    Public Function InnerXML(ByVal el As XElement) As String
        ' The reader is disposed when Using ends; MoveToContent puts it on the element itself
        ' before reading.
        Using reader As XmlReader = el.CreateReader
            reader.MoveToContent()
            ' Returns the markup of the children without the element's own tags, so
            ' <a><b>1</b></a> gives "<b>1</b>".
            Return reader.ReadInnerXml
        End Using
    End Function

End Module
End Namespace
