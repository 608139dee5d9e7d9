Imports GaldeLio.HardCoreClient6
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports System.ComponentModel

Namespace Global.GaldeLio
''' <summary>
''' Extension helpers for settings XML. The read helpers return the supplied default when the
''' parent, node or conversion is missing or fails. They never pass an exception to the caller.
''' </summary>
Module XmlFn

#Region "Reading XML Functions"

    ''' <summary>
    ''' ReadXmlValue reads out the InnerText from a XElement as a string,
    ''' unfound values will return the defaultValue
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <param name="valueName"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function ReadXmlValue(parent As XElement, valueName As XName, defaultValue As String) As String
        ' Only a direct child named valueName is read, and the first one wins. An element that
        ' exists but is empty returns "", not the default.
        If parent Is Nothing Then Return defaultValue
        Try
            Dim node As XElement = parent.Element(valueName)
            If node Is Nothing Then Return defaultValue

            Return node.Value
        Catch ex As Exception
            Return defaultValue
        End Try

    End Function

    ''' <summary>
    ''' ReadXmlValue reads out the InnerText from a XElement, it uses reflection to identify Type of T (8 Bit Int, Int16, Int32, Int64, Double, String)
    ''' CType conversion is done loosely so anomalies will always be possible - note that unfound values will return the defaultValue
    ''' </summary>
    ''' <typeparam name="T">CType operators need base types 8Bit,16Bit,32Bit,64Bit</typeparam>
    ''' <param name="parent"></param>
    ''' <param name="valueName"></param>
    ''' <param name="defaultValue"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function ReadXmlValue(Of T As Structure)(parent As XElement, valueName As XName, defaultValue As T) As T
        ' T is restricted to structures. Text that cannot convert to T, or overflows it (e.g.
        ' "300" for Byte), lands in the Catch and returns the default.
        If parent Is Nothing Then Return defaultValue
        Try
            Dim node As XElement = parent.Element(valueName)
            If node Is Nothing Then Return defaultValue

            ' Enum.TryParse ignores case and also accepts numeric text. "7" parses even when no
            ' member has that value, and "A, B" combines flag names.
            If GetType(T).IsEnum Then
                Dim newEnum As New T
                If [Enum].TryParse(node.Value, True, newEnum) Then
                    Return newEnum
                Else
                    Return defaultValue
                End If
            End If

            ' The TimeSpan converter parses text such as "00:00:05". This is the "c" format that
            ' ToXElement(TimeSpan) writes.
            If GetType(T) = GetType(TimeSpan) Then
                Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(node.Value), T)
            End If

            If GetType(T) = GetType(Guid) Then
                Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(node.Value), T)
            End If

            ' Blank text reads as 0 rather than the default. The "0" is also written into the
            ' loaded element, so a later save of this tree stores it.
            If GetType(T) = GetType(Integer) Then
                If String.IsNullOrWhiteSpace(node.Value) Then
                    node.Value = "0"
                End If
                Return CTypeDynamic(Of T)(node.Value)
            End If

            ' cTypeDynamic also handles strings and numbers and a little bit more,
            ' in For example 100% = 1.0 but we do not want that for ReadXmlValue use
            Return CTypeDynamic(Of T)(node.Value)
        Catch ex As Exception
            Return defaultValue
        End Try

    End Function

    ''' <summary>
    ''' Overload exists because static types do not implement inheritance,
    ''' so CType(T) is not compatible with XDocument or XElement,
    ''' this code is therefore almost identical to previous one
    ''' </summary>
    <Extension()>
    Public Function ReadSettingFromXml(Of T As Structure)(settingsXml As XDocument, settingPath As String, defaultValue As T) As T
        ' The path is evaluated from the root element, e.g. "Network/Port" finds root > Network >
        ' Port. Only the first match is used. This overload has no Integer branch, so a blank
        ' Integer returns the default, not 0.
        If settingsXml Is Nothing Then Return defaultValue
        Try
            ' A document with no root makes Root Nothing. The resulting exception is caught and
            ' the default is returned.
            Dim node = settingsXml.Root.XPathSelectElement(settingPath)
            If node Is Nothing Then Return defaultValue

            If GetType(T).IsEnum Then
                Dim newEnum As New T
                If [Enum].TryParse(node.Value, True, newEnum) Then
                    Return newEnum
                Else
                    Return defaultValue
                End If
            End If

            If GetType(T) = GetType(TimeSpan) Then
                Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(node.Value), T)
            End If

            If GetType(T) = GetType(Guid) Then
                Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(node.Value), T)
            End If

            Return CTypeDynamic(Of T)(node.Value)
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Overload exists because static types do not implement inheritance,
    ''' so CType(T) is not compatible with XDocument or XElement,
    ''' this code is therefore almost identical to previous one
    ''' </summary>
    <Extension()>
    Public Function ReadSettingFromXml(Of T As Structure)(settingsXml As XElement, settingPath As String, defaultValue As T) As T
        If settingsXml Is Nothing Then Return defaultValue
        Try
            ' Here the path is relative to the element passed in, not to a document root.
            Dim node = settingsXml.XPathSelectElement(settingPath)
            If node Is Nothing Then Return defaultValue

            If GetType(T).IsEnum Then
                Dim newEnum As New T
                If [Enum].TryParse(node.Value, True, newEnum) Then
                    Return newEnum
                Else
                    Return defaultValue
                End If
            End If

            If GetType(T) = GetType(TimeSpan) Then
                Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(node.Value), T)
            End If

            If GetType(T) = GetType(Guid) Then
                Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(node.Value), T)
            End If

            ' Unlike the XDocument overload, a blank Integer here becomes 0 and is written back
            ' into the element.
            If GetType(T) = GetType(Integer) Then
                If String.IsNullOrWhiteSpace(node.Value) Then
                    node.Value = "0"
                End If
                Return CTypeDynamic(Of T)(node.Value)
            End If
            Return CTypeDynamic(Of T)(node.Value)
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Overload exists because static types do not implement inheritance,
    ''' so CType(T) is not compatible with XDocument or XElement,
    ''' this code is therefore almost identical to previous one
    ''' </summary>
    <Extension()>
    Public Function ReadSettingFromXml(settingsXml As XDocument, settingPath As String, defaultValue As String) As String
        ' A found but empty element returns "", not the default. The default applies only when the
        ' node is absent.
        If settingsXml Is Nothing Then Return defaultValue
        Try
            Dim node = settingsXml.Root.XPathSelectElement(settingPath)

            If node Is Nothing Then
                Return defaultValue
            End If

            Return CTypeDynamic(Of String)(node.Value)

        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Overload exists because static types do not implement inheritance,
    ''' so CType(T) is not compatible with XDocument or XElement,
    ''' this code is therefore almost identical to previous one
    ''' </summary>
    <Extension()>
    Public Function ReadSettingFromXml(settingsXml As XElement, settingPath As String, defaultValue As String) As String
        If settingsXml Is Nothing Then Return defaultValue
        Try
            Dim node = settingsXml.XPathSelectElement(settingPath)

            If node Is Nothing Then
                Return defaultValue
            End If

            Return CTypeDynamic(Of String)(node.Value)

        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Gets an element or creates it, if not found - without saving to disk, will still add newly valued element to supplied parent (if parent not null)
    ''' </summary>
    ''' <param name="source"></param>
    ''' <param name="nodeName"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function GetOrCreateElement(source As XElement, nodeName As XName) As XElement
        ' Returns the first existing child with this name. If there is none, an empty one is
        ' appended as the last child. Duplicates already present are left as they are.
        If source Is Nothing Then Return Nothing
        Dim element As XElement = source.Elements(nodeName).FirstOrDefault
        If element Is Nothing Then
            element = New XElement(nodeName)
            source.Add(element)
        End If
        Return element
    End Function

    ''' <summary>
    ''' Matches on local name only, so &lt;Port&gt; and &lt;x:Port&gt; both match whatever their
    ''' namespace. Across a sequence, containers are searched in order.
    ''' </summary>
    <Extension()>
    Public Function ElementsAnyNs(Of T As XContainer)(source As IEnumerable(Of T), localName As String) As IEnumerable(Of XElement)
        Return From e In source.Elements Where e.Name.LocalName = localName
    End Function

    <Extension()>
    Public Function ElementAnyNs(Of T As XContainer)(source As IEnumerable(Of T), localName As String) As XElement
        Return (From e In source.Elements Where e.Name.LocalName = localName).FirstOrDefault
    End Function

    <Extension()>
    Public Function ElementsAnyNs(source As XElement, localName As String) As IEnumerable(Of XElement)
        Return From e In source.Elements Where e.Name.LocalName = localName
    End Function

    <Extension()>
    Public Function ElementAnyNs(source As XElement, localName As String) As XElement
        Return (From e In source.Elements Where e.Name.LocalName = localName).FirstOrDefault
    End Function
#End Region

    ''' <summary>
    ''' Returns an element holding the value
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="nodeName"></param>
    ''' <returns>Element or Null if no node name is supplied</returns>
    <Extension()>
    Public Function ToXElement(value As Boolean, nodeName As XName) As XElement
        ' Nothing is returned for a missing or blank name. XContainer.Add ignores Nothing, so the
        ' result can be added directly.
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
        ' XElement formats content through XmlConvert. True is written as "true" and 0.5 as "0.5",
        ' whatever the current culture.
        Return (New XElement(nodeName, value))
    End Function

    ''' <summary>
    ''' Returns an element holding the value
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="nodeName"></param>
    ''' <returns>Element or Null if no node name is supplied</returns>
    <Extension()>
    Public Function ToXElement(value As Int32, nodeName As XName) As XElement
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
        Return (New XElement(nodeName, value))
    End Function

    ''' <summary>
    ''' Returns an element holding the value
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="nodeName"></param>
    ''' <returns>Element or Null if no node name is supplied</returns>
    <Extension()>
    Public Function ToXElement(value As Decimal, nodeName As XName) As XElement
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
        Return (New XElement(nodeName, value))
    End Function

    ''' <summary>
    ''' Returns an element holding the value
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="nodeName"></param>
    ''' <returns>Element or Null if no node name is supplied</returns>
    <Extension()>
    Public Function ToXElement(value As Int16, nodeName As XName) As XElement
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
        Return (New XElement(nodeName, value))
    End Function

    ''' <summary>
    ''' Returns an element holding the value
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="nodeName"></param>
    ''' <returns>Element or Null if no node name is supplied</returns>
    <Extension()>
    Public Function ToXElement(value As Single, nodeName As XName) As XElement
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
        Return (New XElement(nodeName, value))
    End Function

    ''' <summary>
    ''' Returns an element holding the value
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="nodeName"></param>
    ''' <returns>Element or Null if no node name is supplied</returns>
    <Extension()>
    Public Function ToXElement(value As Double, nodeName As XName) As XElement
        If nodeName Is Nothing OrElse String.IsNullOrWhiteSpace(nodeName.LocalName) Then Return Nothing
        Return (New XElement(nodeName, value))
    End Function

    ''' <summary>
    ''' Converts a timespan to an element formatted as hh:mm:ss
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="nodeName"></param>
    ''' <returns>Xelement or null of nodeName is suppplied as null</returns>
    <Extension()>
    Public Function ToXElement(value As TimeSpan, nodeName As XName) As XElement
        ' The "c" format writes days when present: 5 seconds gives "00:00:05", and 1 day 2 hours
        ' gives "1.02:00:00".
        If nodeName Is Nothing Then Return Nothing
        Return (New XElement(nodeName, value.ToString("c")))
    End Function

    ''' <summary>
    ''' Used on Datetime  values initialised for immediate play without any scheduling 
    ''' effectively this is when existing timestamps are cleared and live recalculation is nullified
    ''' </summary>
    ''' <param name="value">date input as date</param>
    ''' <param name="nodeName"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function ToXElement(value As DateTime, nodeName As XName) As XElement
        ' Comparing to Nothing tests for DateTime.MinValue, so MinValue produces no element. Utc
        ' mode converts Local and Unspecified values to UTC and appends "Z".
        If value = Nothing Then Return Nothing
        Return (New XElement(nodeName, XmlConvert.ToString(value, XmlDateTimeSerializationMode.Utc)))
    End Function

    <Extension()>
    Public Function StripUnicodeCharacters(inputValue As String) As String
        If String.IsNullOrWhiteSpace(inputValue) Then Return ""
        Dim output = inputValue
        Return New String((From c In CStr(output) Where c = vbCr OrElse c = vbLf OrElse Not Char.IsControl(c)).ToArray)
    End Function

    ''' <summary>
    ''' Returns either nothing in instances where string contains no content 
    ''' or a XElement with appended text only if text could be encoded or created
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="nodeName"></param>
    ''' <returns>nothing or Xelement</returns>
    <Extension()>
    Public Function ToXElement(value As String, nodeName As XName) As XElement
        ' Empty or whitespace-only text yields Nothing, so optional values are left out. Stripping
        ' runs after this check, so text made only of non-whitespace control characters gives an
        ' empty element.
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        value = StripUnicodeCharacters(value)
        Return (New XElement(nodeName, value))
    End Function

    ''' <summary>
    ''' Returns either nothing in instances where string contains no content 
    ''' or a XElement with appended text and attributes only if text or attributes 
    ''' could be encoded or created
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="nodeName"></param>
    ''' <returns>nothing or XElement</returns>
    <Extension()>
    Public Function ToXElement(value As String, nodeName As XName, ParamArray attributes() As XAttribute) As XElement
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        value = StripUnicodeCharacters(value)
        Dim newEl = New XElement(nodeName, value)
        ' Any existing attributes are replaced. Passing no attributes leaves none, and two
        ' attributes with the same name throw.
        newEl.ReplaceAttributes(DirectCast(attributes, Object()))
        Return newEl
    End Function

    ''' <summary>
    ''' Returns either nothing in instances where string contains no content 
    ''' or a XElement with appended CDATA only if text could be encoded or created
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="nodeName"></param>
    ''' <returns>nothing or Xelement</returns>
    <Extension()>
    Public Function ToXElementCData(value As String, nodeName As XName) As XElement
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        value = StripUnicodeCharacters(value)
        ' Same checks as ToXElement, but the text is written as a CDATA section instead of escaped
        ' text.
        Return (New XElement(nodeName, New XCData(value)))
    End Function

    ''' <summary>
    ''' Returns either nothing in instances where string contains no content 
    ''' or a XElement with appended CData and attributes only if text or attributes 
    ''' could be encoded or created
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="nodeName"></param>
    ''' <returns>nothing or XElement</returns>
    <Extension()>
    Public Function ToXElementCData(value As String, nodeName As XName, ParamArray attributes() As XAttribute) As XElement
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        value = StripUnicodeCharacters(value)
        Dim newEl = New XElement(nodeName, New XCData(value))
        newEl.ReplaceAttributes(DirectCast(attributes, Object()))
        Return newEl
    End Function

    <Extension()>
    Public Function ToXElement(value As [Enum], nodeName As XName) As XElement
        ' Writes the member name, or the number for an undefined value. The readers'
        ' case-insensitive TryParse reads either form back.
        Return (New XElement(nodeName, value.ToString))
    End Function

#Region "InnerXML"


    ''' <summary>
    ''' Returns the inner XML of the element
    ''' </summary>
    ''' <param name="el"></param>
    ''' <returns></returns>
    <Extension>
    Public Function InnerXML(el As XElement) As String
        ' Returns the markup of the children and text, without the element's own start and end
        ' tags.
        Using reader = el.CreateReader()
            reader.MoveToContent()
            Return reader.ReadInnerXml()
        End Using
    End Function
#End Region

End Module
End Namespace
