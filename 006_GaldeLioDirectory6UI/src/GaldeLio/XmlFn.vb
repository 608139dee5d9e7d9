' Converts between XML elements and typed values. Reader functions find a child by name, or by an
' XPath relative to a root or element, and turn its text into a string, enum, TimeSpan, Guid,
' Color, Thickness or other value type. If the parent, the node or the conversion is missing or
' fails, they return the caller's default. ToXElement overloads go the other way and return
' Nothing for values that should be omitted, and LINQ to XML ignores Nothing content when the
' result is added to a parent. The writers emit text in the forms the readers parse, such as
' invariant numbers, constant-format TimeSpans and enum names. Helpers also find or create child
' elements, match children by local name across namespaces and strip control characters from text.
Imports GaldeLio.Directory6.UI
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports System.Xml
Imports System.Xml.XPath

Namespace Global.GaldeLio
    Module XmlFn

        ''' <summary>
        ''' Returns the raw text of the first direct child named valueName. A missing parent, a
        ''' missing child or any exception yields defaultValue, while an empty child yields an empty
        ''' string.
        ''' </summary>
        Public Function ReadXmlValue(parent As XElement, valueName As XName, defaultValue As String) As String
            If parent Is Nothing Then Return defaultValue
            Try
                Dim element As XElement = parent.Element(valueName)
                If element Is Nothing Then Return defaultValue
                Return element.Value
            Catch ex As Exception
                Return defaultValue
            End Try
        End Function

        ' ToXElement writes Double, Decimal and Single in the invariant form, so they are read back
        ' the same way; every other type goes through Visual Basic conversion rules.
        Private Function FromXmlText(Of T)(text As String) As T
            If GetType(T) Is GetType(Double) OrElse GetType(T) Is GetType(Decimal) OrElse GetType(T) Is GetType(Single) Then
                Return DirectCast(Convert.ChangeType(text, GetType(T), System.Globalization.CultureInfo.InvariantCulture), T)
            End If
            ' CTypeDynamic applies Visual Basic conversion rules, so the Boolean text "true"
            ' written by the Boolean ToXElement converts back to True.
            Return CTypeDynamic(Of T)(text)
        End Function

        ''' <summary>
        ''' Typed reader for a direct child. The type tests run in order and the first match picks
        ''' the converter, and every failure is caught and turned into defaultValue.
        ''' </summary>
        Public Function ReadXmlValue(Of T As Structure)(parent As XElement, valueName As XName, defaultValue As T) As T
            If parent Is Nothing Then Return defaultValue
            Try
                Dim element As XElement = parent.Element(valueName)
                If element Is Nothing Then Return defaultValue
                ' Enums are parsed case-insensitively by name, and Enum.TryParse also accepts
                ' numeric text. A failed parse returns defaultValue without throwing.
                If GetType(T).IsEnum Then
                    Dim result As T = New T()
                    If [Enum].TryParse(Of T)(element.Value, True, result) Then Return result
                    Return defaultValue
                End If
                If GetType(T) Is GetType(TimeSpan) Then
                    ' TimeSpan, Guid and Thickness use their registered type converters. A
                    ' TimeSpan written by ToXElement, such as "1.02:00:00" for one day and two
                    ' hours, parses back here.
                    Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(element.Value), T)
                End If
                If GetType(T) Is GetType(Guid) Then
                    Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(element.Value), T)
                End If
                If GetType(T) Is GetType(Color) Then
                    ' ColorConverter accepts named colors and hex forms such as "#FF0000FF", the
                    ' form Color.ToString produces for opaque blue.
                    Return DirectCast(ColorConverter.ConvertFromString(element.Value), T)
                End If
                If GetType(T) Is GetType(Thickness) Then
                    Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(element.Value), T)
                End If
                If GetType(T) Is GetType(Integer) Then
                    ' Blank integer text is rewritten as "0" in the source XML before conversion.
                    ' The read then returns 0 rather than defaultValue, and the caller's tree is
                    ' changed as a side effect.
                    If String.IsNullOrWhiteSpace(element.Value) Then element.Value = "0"
                    Return CTypeDynamic(Of T)(element.Value)
                End If
                ' Remaining types, such as Boolean, Double or Short, go through FromXmlText.
                Return FromXmlText(Of T)(element.Value)
            Catch ex As Exception
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' XPath overload for a document. settingPath is evaluated against the root element, so it
        ''' is relative to the root, and a document with no root ends in the caught exception and
        ''' defaultValue.
        ''' </summary>
        Public Function ReadSettingFromXml(Of T As Structure)(settingsXml As XDocument, settingPath As String, defaultValue As T) As T
            If settingsXml Is Nothing Then Return defaultValue
            Try
                Dim element As XElement = settingsXml.Root.XPathSelectElement(settingPath)
                If element Is Nothing Then Return defaultValue
                If GetType(T).IsEnum Then
                    Dim result As T = New T()
                    If [Enum].TryParse(Of T)(element.Value, True, result) Then Return result
                    Return defaultValue
                End If
                If GetType(T) Is GetType(TimeSpan) Then
                    Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(element.Value), T)
                End If
                If GetType(T) Is GetType(Guid) Then
                    Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(element.Value), T)
                End If
                If GetType(T) Is GetType(Color) Then
                    Return DirectCast(ColorConverter.ConvertFromString(element.Value), T)
                End If
                ' This overload has no blank-integer case, so empty integer text goes to
                ' FromXmlText. If that conversion throws, defaultValue is returned instead of 0.
                Return FromXmlText(Of T)(element.Value)
            Catch ex As Exception
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' Same as the document overload but relative to the given element, with two extra cases.
        ''' Blank Color text returns defaultValue, and blank integer text is rewritten as "0" in the
        ''' element and read as 0.
        ''' </summary>
        Public Function ReadSettingFromXml(Of T As Structure)(settingsXml As XElement, settingPath As String, defaultValue As T) As T
            If settingsXml Is Nothing Then Return defaultValue
            Try
                Dim element As XElement = settingsXml.XPathSelectElement(settingPath)
                If element Is Nothing Then Return defaultValue
                If GetType(T).IsEnum Then
                    Dim result As T = New T()
                    If [Enum].TryParse(Of T)(element.Value, True, result) Then Return result
                    Return defaultValue
                End If
                If GetType(T) Is GetType(TimeSpan) Then
                    Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(element.Value), T)
                End If
                If GetType(T) Is GetType(Guid) Then
                    Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(element.Value), T)
                End If
                If GetType(T) Is GetType(Color) Then
                    If String.IsNullOrWhiteSpace(element.Value) Then Return defaultValue
                    Return DirectCast(ColorConverter.ConvertFromString(element.Value), T)
                End If
                If GetType(T) Is GetType(Integer) Then
                    If String.IsNullOrWhiteSpace(element.Value) Then element.Value = "0"
                    Return CTypeDynamic(Of T)(element.Value)
                End If
                Return FromXmlText(Of T)(element.Value)
            Catch ex As Exception
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' String lookup by XPath against the root. A found but empty element returns an empty
        ''' string, not defaultValue.
        ''' </summary>
        Public Function ReadSettingFromXml(settingsXml As XDocument, settingPath As String, defaultValue As String) As String
            If settingsXml Is Nothing Then Return defaultValue
            Try
                Dim element As XElement = settingsXml.Root.XPathSelectElement(settingPath)
                If element Is Nothing Then Return defaultValue
                Return CTypeDynamic(Of String)(element.Value)
            Catch ex As Exception
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' Element-relative version of the string lookup, with the same fallbacks.
        ''' </summary>
        Public Function ReadSettingFromXml(settingsXml As XElement, settingPath As String, defaultValue As String) As String
            If settingsXml Is Nothing Then Return defaultValue
            Try
                Dim element As XElement = settingsXml.XPathSelectElement(settingPath)
                If element Is Nothing Then Return defaultValue
                Return CTypeDynamic(Of String)(element.Value)
            Catch ex As Exception
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' Returns the first direct child with the exact name, or appends a new empty child at the
        ''' end of source when none exists, so repeated calls reuse the same element. A null source
        ''' gives Nothing.
        ''' </summary>
        Public Function GetOrCreateElement(source As XElement, nodeName As XName) As XElement
            If source Is Nothing Then Return Nothing
            Dim element As XElement = source.Elements(nodeName).FirstOrDefault()
            If element Is Nothing Then
                element = New XElement(nodeName)
                source.Add(element)
            End If
            Return element
        End Function

        ''' <summary>
        ''' Collects the direct child elements of every container in source whose local name
        ''' matches, ignoring namespaces. The query is deferred and runs only when enumerated.
        ''' </summary>
        Public Function ElementsAnyNs(Of T As XContainer)(source As IEnumerable(Of T), localName As String) As IEnumerable(Of XElement)
            Return source.Elements().Where(Function(e) e.Name.LocalName = localName)
        End Function

        ''' <summary>
        ''' Returns the first child, across all containers in order, whose local name matches, or
        ''' Nothing.
        ''' </summary>
        Public Function ElementAnyNs(Of T As XContainer)(source As IEnumerable(Of T), localName As String) As XElement
            Return source.Elements().Where(Function(e) e.Name.LocalName = localName).FirstOrDefault()
        End Function

        ''' <summary>
        ''' Single-element forms of the namespace-blind lookups; source must not be Nothing.
        ''' </summary>
        Public Function ElementsAnyNs(source As XElement, localName As String) As IEnumerable(Of XElement)
            Return source.Elements().Where(Function(e) e.Name.LocalName = localName)
        End Function

        Public Function ElementAnyNs(source As XElement, localName As String) As XElement
            Return source.Elements().Where(Function(e) e.Name.LocalName = localName).FirstOrDefault()
        End Function

        Public Function ToXElement(value As Boolean, nodeName As XName) As XElement
            ' A missing or blank name returns Nothing, so the value is dropped from the parent.
            ' The XElement constructor writes numbers and Booleans in XmlConvert form whatever the
            ' culture, for example True as "true" and 1.5 as "1.5".
            If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
            Return New XElement(nodeName, value)
        End Function

        Public Function ToXElement(value As Integer, nodeName As XName) As XElement
            If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
            Return New XElement(nodeName, value)
        End Function

        Public Function ToXElement(value As Decimal, nodeName As XName) As XElement
            If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
            Return New XElement(nodeName, value)
        End Function

        Public Function ToXElement(value As Short, nodeName As XName) As XElement
            If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
            Return New XElement(nodeName, value)
        End Function

        Public Function ToXElement(value As Single, nodeName As XName) As XElement
            If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
            Return New XElement(nodeName, value)
        End Function

        Public Function ToXElement(value As Double, nodeName As XName) As XElement
            If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
            Return New XElement(nodeName, value)
        End Function

        Public Function ToXElement(value As TimeSpan, nodeName As XName) As XElement
            If nodeName Is Nothing Then Return Nothing
            ' The "c" format gives [-][d.]hh:mm:ss[.fffffff], so 90 minutes becomes "01:30:00",
            ' which the TimeSpan converter in the readers parses.
            Return New XElement(nodeName, value.ToString("c"))
        End Function

        Public Function ToXElement(value As DateTime, nodeName As XName) As XElement
            ' DateTime.MinValue counts as no value and produces Nothing. Other values are written
            ' with XmlConvert in UTC mode, so a local time is converted to UTC and the text ends
            ' in "Z".
            If value = DateTime.MinValue Then Return Nothing
            Return New XElement(nodeName, XmlConvert.ToString(value, XmlDateTimeSerializationMode.Utc))
        End Function

        Public Function ToXElement(value As Thickness, nodeName As XName) As XElement
            ' The text from Thickness.ToString is what the Thickness branch of ReadXmlValue passes
            ' to its type converter.
            Return New XElement(nodeName, value.ToString())
        End Function

        Public Function ToXElement(value As Color, nodeName As XName) As XElement
            Return New XElement(nodeName, value.ToString())
        End Function

        Public Function ToXElement(value As Color?, nodeName As XName) As XElement
            ' An empty nullable gives Nothing, so nothing is written. Otherwise the color's own
            ' text is used, as in the non-nullable overload.
            If Not value.HasValue Then Return Nothing
            Return New XElement(nodeName, value.ToString())
        End Function

        Public Function ToXElement(value As Brush, nodeName As XName) As XElement
            ' The brush's own ToString decides the text, and a null brush is omitted.
            If value Is Nothing Then Return Nothing
            Return New XElement(nodeName, value.ToString())
        End Function

        Public Function StripUnicodeCharacters(inputValue As String) As String
            ' Blank input, including whitespace only, returns an empty string. Otherwise every
            ' control character except CR and LF is removed, so "a" & vbTab & "b" & vbCrLf becomes
            ' "ab" & vbCrLf.
            If String.IsNullOrWhiteSpace(inputValue) Then Return ""
            Dim input As String = inputValue
            Return New String(input.Where(Function(c) c = vbCr OrElse c = vbLf OrElse Not Char.IsControl(c)).ToArray())
        End Function

        Public Function ToXElement(value As String, nodeName As XName) As XElement
            ' Blank strings return Nothing, so the element is omitted. Text that is not blank but
            ' holds only control characters, such as ChrW(1), still yields an element with empty
            ' content.
            If String.IsNullOrWhiteSpace(value) Then Return Nothing
            value = StripUnicodeCharacters(value)
            Return New XElement(nodeName, value)
        End Function

        Public Function ToXElement(value As String, nodeName As XName, ParamArray attributes As XAttribute()) As XElement
            If String.IsNullOrWhiteSpace(value) Then Return Nothing
            value = StripUnicodeCharacters(value)
            Dim element As New XElement(nodeName, value)
            ' ReplaceAttributes sets exactly the given attributes on the new element.
            element.ReplaceAttributes(attributes)
            Return element
        End Function

        Public Function ToXElementCData(value As String, nodeName As XName) As XElement
            If String.IsNullOrWhiteSpace(value) Then Return Nothing
            value = StripUnicodeCharacters(value)
            ' The text is wrapped in a CDATA section instead of being escaped as ordinary content.
            Return New XElement(nodeName, New XCData(value))
        End Function

        Public Function ToXElementCData(value As String, nodeName As XName, ParamArray attributes As XAttribute()) As XElement
            If String.IsNullOrWhiteSpace(value) Then Return Nothing
            value = StripUnicodeCharacters(value)
            Dim element As New XElement(nodeName, New XCData(value))
            element.ReplaceAttributes(attributes)
            Return element
        End Function

        Public Function ToXElement(value As [Enum], nodeName As XName) As XElement
            ' Writes the member name, so a combined flags value comes out as "A, B", which the
            ' enum branch of the readers parses back case-insensitively. value must not be
            ' Nothing.
            Return New XElement(nodeName, value.ToString())
        End Function

        Public Function InnerXML(el As XElement) As String
            ' MoveToContent puts the reader on el itself, so ReadInnerXml returns the markup of
            ' its children and text without el's own start and end tags.
            Using reader As XmlReader = el.CreateReader()
                reader.MoveToContent()
                Return reader.ReadInnerXml()
            End Using
        End Function

    End Module
End Namespace
