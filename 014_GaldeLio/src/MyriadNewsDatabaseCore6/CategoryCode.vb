' Describes a text-matching rule: the text to match, a flag set of fields to check, a match type,
' and a target category held both as an object and as a number. Each setter raises PropertyChanged
' only when its value actually changes, and every data setter also marks the rule as edited.
' ToXElement and ReadFromXElement round-trip the rule through XML using only the category number.
' Loading clears IsEdited afterwards, so a freshly read rule starts unedited. Equality looks only
' at the text, fields and match type.
Imports System.ComponentModel
Imports System.Xml.Linq
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News.Database

Namespace MyriadNewsDatabaseCore6
Public Class CategoryCode
    Implements INotifyPropertyChanged

    ' So you can set the fields it will check
    <Flags()>
    Public Enum CategoryCodeFieldEnum
        ''' <summary>
        ''' Flag values are powers of two so that fields combine with Or. For example, Title Or Body
        ''' is 6, and FieldsToCheckText then reads "Title, Body".
        ''' </summary>
        None = 0
        Category = 1
        Title = 2
        Body = 4
        Cut = 8
    End Enum

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' Every data setter calls this, so a change both flags the rule as edited and notifies.
    ''' IsEdited raises its own notification only when it actually flips.
    ''' </summary>
    Protected Friend Sub NotifyEditedPropertyChanged(propName As String)
        IsEdited = True
        NotifyPropertyChanged(propName)
    End Sub

    ''' <summary>
    ''' Category and CategoryNumber are ignored, so two rules with the same text, fields and match
    ''' type are equal even when they point at different categories.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim newTest = TryCast(obj, CategoryCode)
        If newTest Is Nothing Then Return False
        If Not Object.Equals(TextToMatch, newTest.TextToMatch) Then Return False
        If Not Object.Equals(FieldsToCheck, newTest.FieldsToCheck) Then Return False
        If Not Object.Equals(MatchType, newTest.MatchType) Then Return False
        Return True
    End Function

    Public Property IsEdited As Boolean
        Get
            Return _IsEdited
        End Get
        Set(value As Boolean)
            If Not _IsEdited.Equals(value) Then
                _IsEdited = value
                NotifyPropertyChanged("IsEdited")
            End If
        End Set
    End Property
    Private _IsEdited As Boolean

    Public Property TextToMatch As String
        Get
            Return _TextToMatch
        End Get
        Set(value As String)
            ' When the backing value is Nothing, the assignment always happens and marks the rule
            ' edited, even if the new value is also Nothing. Otherwise an equal string is ignored.
            If _TextToMatch Is Nothing OrElse Not _TextToMatch.Equals(value) Then
                _TextToMatch = value
                NotifyEditedPropertyChanged("TextToMatch")
            End If
        End Set
    End Property
    Private _TextToMatch As String

    Public Property FieldsToCheck As CategoryCodeFieldEnum
        Get
            Return _FieldsToCheck
        End Get
        Set(value As CategoryCodeFieldEnum)
            If Not _FieldsToCheck.Equals(value) Then
                _FieldsToCheck = value
                NotifyEditedPropertyChanged("FieldsToCheck")
                ' FieldsToCheckText is derived from FieldsToCheck, so its notification must be
                ' raised here for bound displays to refresh.
                NotifyPropertyChanged("FieldsToCheckText")
            End If
        End Set
    End Property
    Private _FieldsToCheck As CategoryCodeFieldEnum = CategoryCodeFieldEnum.None

    Public ReadOnly Property FieldsToCheckText As String
        Get
            Return FieldsToCheck.ToString
        End Get
    End Property

    Public Property MatchType As TextMatchTypeEnum
        Get
            Return _MatchType
        End Get
        Set(value As TextMatchTypeEnum)
            If Not _MatchType.Equals(value) Then
                _MatchType = value
                NotifyEditedPropertyChanged("MatchType")
            End If
        End Set
    End Property
    ''' <summary>
    ''' This default and the None default for FieldsToCheck match the fallbacks that
    ''' ReadFromXElement uses.
    ''' </summary>
    Private _MatchType As TextMatchTypeEnum = TextMatchTypeEnum.WholeField

    Public Property Category As Category
        Get
            Return _Category
        End Get
        Set(value As Category)
            ' This follows the same Nothing rule as TextToMatch and relies on Category's own
            ' Equals for the comparison.
            If _Category Is Nothing OrElse Not _Category.Equals(value) Then
                _Category = value
                NotifyEditedPropertyChanged("Category")
            End If
        End Set
    End Property
    Private _Category As Category

    Public Property CategoryNumber As Integer
        Get
            Return _CategoryNumber
        End Get
        Set(value As Integer)
            If Not _CategoryNumber.Equals(value) Then
                _CategoryNumber = value
                NotifyEditedPropertyChanged("CategoryNumber")
            End If
        End Set
    End Property
    Private _CategoryNumber As Integer

    ''' <summary>
    ''' Only TextToMatch (as CDATA), FieldsToCheck, MatchType and CategoryNumber are written. The
    ''' Category object itself is not serialized; only its number is kept.
    ''' </summary>
    Public Function ToXElement(name As String) As XElement
        Dim e As XElement = New XElement(XName.Get(name))
        e.Add(XmlFn.ToXElementCData(TextToMatch, "text"))
        e.Add(XmlFn.ToXElement(FieldsToCheck, "field"))
        e.Add(XmlFn.ToXElement(MatchType, "matchType"))
        e.Add(XmlFn.ToXElement(CategoryNumber, "category"))
        Return e
    End Function
    Public Shared Function ReadFromXElement(el As XElement) As CategoryCode
        Dim cc As New CategoryCode
        If el IsNot Nothing Then
            ' An exception while reading stops at that setting and leaves the later ones at their
            ' defaults. The partly filled rule is still returned.
            Try
                cc.TextToMatch = XmlFn.ReadSettingFromXml(el, "text", "")
                cc.FieldsToCheck = XmlFn.ReadSettingFromXml(Of CategoryCodeFieldEnum)(el, "field", CategoryCodeFieldEnum.None)
                cc.MatchType = XmlFn.ReadSettingFromXml(Of TextMatchTypeEnum)(el, "matchType", TextMatchTypeEnum.WholeField)
                cc.CategoryNumber = XmlFn.ReadSettingFromXml(Of Integer)(el, "category", 0)
            Catch ex As Exception
            End Try
            ' The setters above set IsEdited to True, so it is reset here to mark a loaded rule as
            ' unchanged. When el is Nothing, a default rule is returned, also unedited.
            cc.IsEdited = False
        End If
        Return cc
    End Function
End Class
End Namespace
