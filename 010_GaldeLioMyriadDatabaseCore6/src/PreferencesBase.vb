Imports GaldeLio.Common6.Metrics
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Xml.Linq
Imports System.Globalization

''' <summary>
''' Base for each preference group. It raises PropertyChanged and keeps custom name/value pairs
''' that are saved with the group as XML.
''' </summary>
Public MustInherit Class PreferencesBase
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Implementations add text values to props and numeric values to metrics. The caller
    ''' supplies both dictionaries, empty.
    ''' </summary>
    Public MustOverride Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    Private _BaseDirectory As String = ""
    Public Property BaseDirectory() As String
        Get
            Return _BaseDirectory
        End Get
        Set(ByVal value As String)
            ' The Nothing check keeps Equals from being called on a null field. While the
            ' field is Nothing, any assignment counts as a change and raises the event.
            If _BaseDirectory Is Nothing OrElse Not _BaseDirectory.Equals(value) Then
                _BaseDirectory = value
                NotifyPropertyChanged(NameOf(BaseDirectory))
            End If
        End Set
    End Property


    <XmlElement(ElementName:="CustomPreferences")>
    Public Property CustomPreferencesXml As XElement
        Get
            ' An empty store yields Nothing rather than an empty wrapper element.
            If _CustomPreferences Is Nothing OrElse _CustomPreferences.Count = 0 Then Return Nothing
            ' Example: {"Volume": "5"} becomes <preference><preference
            ' name="Volume"><value>5</value></preference></preference>. The wrapper shares its
            ' element name with the children.
            Dim el As New XElement(XName.Get("preference", ""))
            el.Add(_CustomPreferences.Select(
                       Function(p)
                           Dim elPi = New XElement(XName.Get("preference", ""))
                           elPi.Add(New XAttribute(XName.Get("name", ""), p.Key))
                           elPi.Add(New XElement(XName.Get("value", ""), p.Value))
                           Return elPi
                       End Function))
            Return el
        End Get
        Set(ByVal value As XElement)
            ' Nothing clears every stored pair. Any other value merges into the current pairs
            ' without clearing them first.
            If value Is Nothing Then
                _CustomPreferences.Clear()
                Exit Property
            End If
            ' Descendants searches every depth, so any "preference" element under value is
            ' read, not only direct children.
            Dim items As XElement() = (From el As XElement In value.Descendants(XName.Get("preference", ""))
                                       Select el).ToArray
            If items.Count > 0 Then

                For Each el As XElement In items
                    Try
                        ' This goes through the string indexer with a default of "". An empty
                        ' value therefore removes the name, and a repeated name keeps its last
                        ' value. An element lacking the name attribute or the value child
                        ' throws and is skipped by the empty Catch.
                        Me.CustomPreference(el.Attribute("name").Value, "") = el.Element("value").Value
                    Catch ex As Exception

                    End Try
                Next
            End If
        End Set
    End Property


    ''' <summary>
    ''' Keys use the default comparer, so names are case-sensitive. Only values that differ from
    ''' the default passed at write time are kept.
    ''' </summary>
    Private ReadOnly _CustomPreferences As New Dictionary(Of String, String)

    ''' <summary>
    ''' Allows a consumer who is unable to modify these classes to add custom preferences to the store
    ''' </summary>
    ''' <param name="preferenceName">Name of the preference (This is case sensitive e.g. "MyPreference" is different to "myPreference")</param>
    ''' <param name="defaultValue">Value to use if the preference has not yet been stored</param>
    <XmlIgnore()>
    Public Property CustomPreference(preferenceName As String, defaultValue As Single) As Single

        Get
            ' With nothing stored, the default's own text is parsed back. Val returns 0 for
            ' text with no leading number, not the default.
            Return CSng(Val(CustomPreference(preferenceName, defaultValue.ToString(CultureInfo.InvariantCulture))))
        End Get
        Set(ByVal value As Single)
            ' The value's text is compared with the default's text, so writing the default
            ' value removes the entry.
            CustomPreference(preferenceName, defaultValue.ToString(CultureInfo.InvariantCulture)) = value.ToString(CultureInfo.InvariantCulture)
        End Set
    End Property


    ''' <summary>
    ''' Allows a consumer who is unable to modify these classes to add custom preferences to the store
    ''' </summary>
    ''' <param name="preferenceName">Name of the preference (This is case sensitive e.g. "MyPreference" is different to "myPreference")</param>
    ''' <param name="defaultValue">Value to use if the preference has not yet been stored</param>
    <XmlIgnore()>
    Public Property CustomPreference(preferenceName As String, defaultValue As Double) As Double
        Get
            Return Val(CustomPreference(preferenceName, defaultValue.ToString(CultureInfo.InvariantCulture)))
        End Get
        Set(ByVal value As Double)
            CustomPreference(preferenceName, defaultValue.ToString(CultureInfo.InvariantCulture)) = value.ToString(CultureInfo.InvariantCulture)
        End Set
    End Property

    ''' <summary>
    ''' Allows a consumer who is unable to modify these classes to add custom preferences to the store
    ''' </summary>
    ''' <param name="preferenceName">Name of the preference (This is case sensitive e.g. "MyPreference" is different to "myPreference")</param>
    ''' <param name="defaultValue">Value to use if the stored value is not successfully converted from text to the type of the defaultValue</param>
    <XmlIgnore()>
    Public Property CustomPreference(preferenceName As String, defaultValue As TimeSpan) As TimeSpan
        Get
            Dim t As TimeSpan
            ' The "c" format round-trips through TryParse; for example, 1h30m is stored as
            ' "01:30:00". Text that fails to parse yields the default.
            If TimeSpan.TryParse(CustomPreference(preferenceName, defaultValue.ToString("c")), t) Then Return t
            Return defaultValue
        End Get
        Set(ByVal value As TimeSpan)
            CustomPreference(preferenceName, defaultValue.ToString("c")) = value.ToString("c")
        End Set
    End Property

    ''' <summary>
    ''' Allows a consumer who is unable to modify these classes to add custom preferences to the store
    ''' </summary>
    ''' <param name="preferenceName">Name of the preference (This is case sensitive e.g. "MyPreference" is different to "myPreference")</param>
    ''' <param name="defaultValue">Value to use if the preference has not yet been stored</param>
    <XmlIgnore()>
    Public Property CustomPreference(preferenceName As String, defaultValue As Integer) As Integer
        Get
            ' CInt rounds half to even, so stored "2.5" gives 2 and "3.5" gives 4. A value
            ' outside the Integer range throws OverflowException.
            Return CInt(Val(CustomPreference(preferenceName, defaultValue.ToString)))
        End Get
        Set(ByVal value As Integer)
            CustomPreference(preferenceName, defaultValue.ToString) = value.ToString
        End Set
    End Property


    ''' <summary>
    ''' Allows a consumer who is unable to modify these classes to add custom preferences to the store
    ''' </summary>
    ''' <param name="preferenceName">Name of the preference (This is case sensitive e.g. "MyPreference" is different to "myPreference")</param>
    ''' <param name="defaultValue">Value to use if the preference has not yet been stored</param>
    <XmlIgnore()>
    Public Property CustomPreference(preferenceName As String, defaultValue As Boolean) As Boolean
        Get
            ' Stored as "1" or "0". CBool also accepts "True"/"False" and other numbers, with
            ' non-zero meaning True. Other text throws InvalidCastException.
            Return CBool(CustomPreference(preferenceName, ModGeneral.ToInvariantString(If(defaultValue, 1, 0))))
        End Get
        Set(ByVal value As Boolean)
            CustomPreference(preferenceName, ModGeneral.ToInvariantString(If(defaultValue, 1, 0))) = ModGeneral.ToInvariantString(If(value, 1, 0))
        End Set
    End Property


    ''' <summary>
    ''' Allows a consumer who is unable to modify these classes to add custom preferences to the store
    ''' </summary>
    ''' <param name="preferenceName">Name of the preference (This is case sensitive e.g. "MyPreference" is different to "myPreference")</param>
    ''' <param name="defaultValue">Value to use if the stored value has not yet been stored or is an empty string</param>
    <XmlIgnore()>
    Public Property CustomPreference(preferenceName As String, defaultValue As String) As String
        Get
            Try
                ' A stored entry is returned as is, even when its text is empty. A Nothing
                ' name makes ContainsKey throw, and the Catch returns the default.
                If _CustomPreferences.ContainsKey(preferenceName) Then Return _CustomPreferences.Item(preferenceName)
                Return defaultValue
            Catch ex As Exception

                Return defaultValue
            End Try
        End Get
        Set(ByVal value As String)
            ' Invariant: the store only holds values that differ from the default given in
            ' this call. Unlike the getter, a Nothing name throws here.
            If _CustomPreferences.ContainsKey(preferenceName) Then
                ' VB string comparison treats Nothing as equal to "", so writing Nothing with
                ' a default of "" also removes the entry.
                If value = defaultValue Then
                    _CustomPreferences.Remove(preferenceName)
                Else
                    _CustomPreferences.Item(preferenceName) = value
                End If
            ElseIf value <> defaultValue Then
                _CustomPreferences.Add(preferenceName, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A custom preference as stored, Nothing when none is; setting it stores the value (Nothing
    ''' removes it).
    ''' </summary>
    <XmlIgnore()>
    Public Property CustomPreference(preferenceName As String) As String
        Get
            Return CustomPreference(preferenceName, CType(Nothing, String))
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                _CustomPreferences.Remove(preferenceName)
            Else
                _CustomPreferences.Item(preferenceName) = value
            End If
        End Set
    End Property

End Class
