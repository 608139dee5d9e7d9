' Wraps text fields in a configurable prefix and suffix, and tests whether a value already carries
' them. Each raw setter keeps the raw text and a processed copy, which the wrapping and matching
' methods use, and it raises change events for both properties. Only the raw values go to and from
' XML, so the processed copies are rebuilt on load.
Imports System.ComponentModel

Namespace MyriadNewsDatabaseCore6.Processing
Public Class TextFieldModifier
    Implements INotifyPropertyChanged

    Event PropertyChanged(obj As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _prefix As String

    Private _suffix As String

    Public ReadOnly Property Prefix As String
        Get
            ' Joining with an empty string turns an unset (Nothing) prefix into "", so callers
            ' never get Nothing.
            Return _prefix & ""
        End Get
    End Property


    Public ReadOnly Property Suffix As String
        Get
            Return _suffix & ""
        End Get

    End Property

    Private _RawPrefix As String
    Public Property RawPrefix As String
        Get
            Return _RawPrefix
        End Get
        Set(value As String)
            ' An unset field always takes the assignment, even of Nothing. Otherwise the
            ' case-sensitive Equals check skips reprocessing and events when the value has not
            ' changed.
            If _RawPrefix Is Nothing OrElse Not _RawPrefix.Equals(value) Then
                _RawPrefix = value
                _prefix = ProcessTextFieldChars(value)
                NotifyPropertyChanged("RawPrefix")
                NotifyPropertyChanged("Prefix")
            End If
        End Set
    End Property

    Private _RawSuffix As String
    Public Property RawSuffix As String
        Get
            Return _RawSuffix
        End Get
        Set(value As String)
            If _RawSuffix Is Nothing OrElse Not _RawSuffix.Equals(value) Then
                _RawSuffix = value
                _suffix = ProcessTextFieldChars(value)
                NotifyPropertyChanged("RawSuffix")
                NotifyPropertyChanged("Suffix")
            End If
        End Set
    End Property

    Public Function ProcessField(Value As String) As String
        Return _prefix & Value & _suffix & ""
    End Function

    Public Function MatchesField(Value As String) As Boolean
        If String.IsNullOrWhiteSpace(Value) Then Return False
        ' If prefix and suffix are empty, any non-blank value matches. For example, prefix "[" and
        ' suffix "]" match "[News]" and "[NEWS]" case-insensitively, but not "[News".
        If Value.StartsWith(_prefix & "", StringComparison.InvariantCultureIgnoreCase) And Value.EndsWith(_suffix & "", StringComparison.InvariantCultureIgnoreCase) Then
            Return True
        End If
        Return False
    End Function

    Public Function ToXElement(name As String) As Xml.Linq.XElement
        Dim el As New Xml.Linq.XElement(Xml.Linq.XName.Get(name))
        el.Add(ToXElementCData(RawPrefix, "rawPrefix"))
        el.Add(ToXElementCData(RawSuffix, "rawSuffix"))
        Return el
    End Function

    Public Shared Function ReadFromXElement(el As Xml.Linq.XElement) As TextFieldModifier
        Dim res As New TextFieldModifier
        If Not el Is Nothing Then
            ' Assigning through the properties runs the processing and raises events. A Nothing
            ' element leaves both raw values unset, so Prefix and Suffix read as empty.
            res.RawPrefix = ReadSettingFromXml(el, "rawPrefix", "")
            res.RawSuffix = ReadSettingFromXml(el, "rawSuffix", "")
        End If
        Return res
    End Function

End Class

End Namespace
