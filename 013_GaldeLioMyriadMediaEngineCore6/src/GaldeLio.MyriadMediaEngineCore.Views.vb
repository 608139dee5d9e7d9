' Provides WPF binding support for media items: a view model that wraps a MediaNowPlayingItem and
' exposes its title and artists as bindable text, a value converter that turns item-type enum
' values into display text, and a markup extension that lists an enum's values for selection
' controls. The view model relays the wrapped model's PropertyChanged events under
' "Model."-prefixed names. It also keeps a newline-joined artist string in step with the model's
' artist list in both directions. The converter and the extension's list entries both swap in the
' same resource strings for Ad and SplitAd, so a listed entry and its converted label agree.
Imports System.Globalization
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports System.Reflection
Imports System.Windows.Markup
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6.My.Resources


#Region " View Models "

Public Class MediaNowPlayingItemViewModel
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler _
       Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region " Model Derived Properties "

#Region " Model "

    ''' <summary>
    ''' WithEvents moves the _Model_PropertyChanged handler from the old model to the new one
    ''' whenever this field is reassigned.
    ''' </summary>
    Private WithEvents _Model As MediaNowPlayingItem

    Public Property Model As MediaNowPlayingItem
        Get
            Return _Model
        End Get
        Set(ByVal value As MediaNowPlayingItem)

            ' A null current model always passes, so assigning Nothing to a view model that has
            ' none still resets Artists to "" and raises both notifications.
            If _Model Is Nothing OrElse Not _Model.Equals(value) Then
                _Model = value

                If _Model IsNot Nothing AndAlso _Model.Artists IsNot Nothing Then
                    ' This goes through the Artists setter, which splits the text again and, when
                    ' it differs from the current value, writes the filtered list back to the
                    ' model; e.g. artists {"A", " ", "B"} become "A" & NewLine & "B" here and the
                    ' model ends up holding a new list {"A", "B"}.
                    Artists = String.Join(Environment.NewLine, _Model.Artists.Where(Function(a) Not String.IsNullOrWhiteSpace(a)))
                Else
                    Artists = ""
                End If
                NotifyPropertyChanged("Model")
                ' ItemTitle reads through to the model, so it changes whenever the model does.
                NotifyPropertyChanged("ItemTitle")
            End If
        End Set
    End Property

    Private Sub _Model_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Model.PropertyChanged
        ' Model changes are relayed with a prefix, and ItemTitle is also raised under its own name
        ' because the view model property reads it from the model.
        NotifyPropertyChanged("Model." & e.PropertyName)
        If e.PropertyName = "ItemTitle" Then NotifyPropertyChanged("ItemTitle")
    End Sub

#End Region

    Public Property ItemTitle As String
        Get
            Return _Model?.ItemTitle
        End Get
        Set(value As String)
            ' The setter only writes to the model; any ItemTitle notification reaches bindings
            ' through the relay in _Model_PropertyChanged, and with no model the value is dropped.
            If _Model IsNot Nothing Then
                If _Model.ItemTitle Is Nothing OrElse Not _Model.ItemTitle.Equals(value) Then
                    _Model.ItemTitle = value
                End If
            End If
        End Set
    End Property

#End Region

#Region " View Derived Properties "

    Private _Artists As String
    Public Property Artists As String
        Get
            Return _Artists
        End Get
        Set(value As String)
            If _Artists Is Nothing OrElse Not _Artists.Equals(value) Then
                _Artists = value
                ' VB string comparison treats Nothing as "", so both Nothing and an empty string
                ' take the clearing branch.
                If _Artists > "" Then
                    ' Empty entries are kept by the split and then dropped by the Where together
                    ' with whitespace-only ones.
                    Dim temp() As String = _Artists.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    If Model IsNot Nothing Then Model.Artists = temp.Where(Function(a) Not String.IsNullOrWhiteSpace(a)).ToList
                Else
                    ' Clears the model's existing list in place, and does nothing when there is no
                    ' model or no list.
                    Model?.Artists?.Clear()
                End If
                NotifyPropertyChanged("Artists")
            End If
        End Set
    End Property

#End Region

    Public Sub New()

    End Sub
    Public Sub New(item As MediaNowPlayingItem)
        Model = item
    End Sub
End Class

#End Region

#Region " Converters "

Public Class MyriadItemTypeDescriptionConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim isAdvert As Boolean
        Dim isSplitAdvert As Boolean
        ' These checks run before the null test; for Nothing, and for any other type, both flags
        ' stay False.
        If TypeOf value Is MediaItemTypes Then
            isAdvert = (value = MediaItemTypes.Ad)
        ElseIf TypeOf value Is MyriadItemTypes Then
            isAdvert = (value = MyriadItemTypes.Ad)
            isSplitAdvert = (value = MyriadItemTypes.SplitAd)
        End If

        Dim FormatTemplate As String = TryCast(parameter, String)
        ' The parameter is a composite format string with the description as {0}; e.g. "Type: {0}"
        ' gives "Type: " followed by the description, and without a parameter the description is
        ' returned as is.
        If String.IsNullOrWhiteSpace(FormatTemplate) Then FormatTemplate = "{0}"

        If value Is Nothing Then
            Return ""
        End If

        Try
            ' Enum.IsDefined throws for a non-enum value, so both that and an enum value that is
            ' not a named member, such as an undefined number cast to the enum, yield UnsetValue
            ' and leave the binding to its fallback.
            If Not [Enum].IsDefined(value.GetType(), value) Then
                Return DependencyProperty.UnsetValue
            End If
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try

        Dim parsedEnum = [Enum].Parse(value.GetType(), value.ToString())

        If parsedEnum Is Nothing Then
            Return ""
        Else
            ' Advert types ignore the format template and return the resource text unchanged.
            If isAdvert Then
                Return ItemTypeResources.AdvertText
            ElseIf isSplitAdvert Then
                Return ItemTypeResources.SplitAdvertText
            Else
                Return String.Format(FormatTemplate, GetEnumDescription(parsedEnum))
            End If
        End If

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function

End Class

Public Class MyriadItemTypeEnumerationExtension

    Inherits MarkupExtension


    Public Sub New(ByVal newEnumType As Type)
        If newEnumType Is Nothing Then
            Throw New ArgumentNullException("newEnumType")
        End If

        EnumType = newEnumType
    End Sub

    ''' <summary>
    ''' Accepts a Nullable of an enum as well as the enum itself; any other type throws
    ''' ArgumentException.
    ''' </summary>
    Public Property EnumType() As Type
        Get
            Return _enumType
        End Get

        Private Set(value As Type)
            If (_enumType <> value) Then
                Dim underlyingType As Type = If(Nullable.GetUnderlyingType(value), value)

                If (underlyingType.IsEnum = False) Then
                    Throw New ArgumentException("Type must be an Enum.")
                End If

                _enumType = value
            End If
        End Set
    End Property
    Private _enumType As Type

    Public Overrides Function ProvideValue(ByVal serviceProvider As IServiceProvider) As Object
        ' Nullable is stripped here, so a nullable enum type lists the same members as the plain
        ' enum, with no entry for null.
        Dim actualEnumType As Type = If(Nullable.GetUnderlyingType(EnumType), EnumType)
        Dim enumValues = [Enum].GetValues(actualEnumType).Cast(Of Object)()

        ' Boxed enum values compare through IComparable, so members come out in order of their
        ' underlying numeric value, not by name.
        Return enumValues.OrderBy(Function(enumValue) enumValue).[Select](Function(enumValue) New EnumerationMember(enumValue)).ToArray()
    End Function


    Protected Function GetDescription(ByVal enumValue As Object) As String
        ' Finds the field named by the value and falls back to that name when the field has no
        ' DescriptionAttribute.
        Dim descriptionAttribute = TryCast(EnumType.GetField(enumValue.ToString()).GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False).FirstOrDefault(), System.ComponentModel.DescriptionAttribute)

        If descriptionAttribute Is Nothing Then
            Return enumValue.ToString()
        End If

        Return descriptionAttribute.Description
    End Function


    ''' <summary>
    ''' One selectable entry: Value holds the boxed enum value and Description its display text.
    ''' </summary>
    Public Class EnumerationMember
        Public Property Description() As String
            Get
                Return _Description

            End Get
            Set(ByVal value As String)
                Me._Description = value
            End Set
        End Property
        Private _Description As String


        Public Property Value() As Object
            Get
                Return _Value
            End Get
            Set(ByVal value As Object)
                Me._Value = value
            End Set
        End Property
        Private _Value As Object

        Public Sub New(ByVal enumValue As Object)
            Me.Value = enumValue

            ' Uses the same Ad and SplitAd overrides as
            ' MyriadItemTypeDescriptionConverter.Convert; all other values use GetEnumDescription.
            If TypeOf enumValue Is MediaItemTypes AndAlso enumValue = MediaItemTypes.Ad Then
                Me.Description = ItemTypeResources.AdvertText
            Else
                If TypeOf enumValue Is MyriadItemTypes AndAlso enumValue = MyriadItemTypes.Ad Then
                    Me.Description = ItemTypeResources.AdvertText
                Else
                    If TypeOf enumValue Is MyriadItemTypes AndAlso enumValue = MyriadItemTypes.SplitAd Then
                        Me.Description = ItemTypeResources.SplitAdvertText
                    Else
                        Me.Description = GetEnumDescription(Me.Value)
                    End If
                End If
            End If
        End Sub

        Public Sub New()

        End Sub
    End Class


End Class

#End Region
