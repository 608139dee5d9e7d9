' A WPF user control that shows, for each attribute, which attributes may follow it in a schedule
' rule. Setting the AttributeViewModel dependency property fires ViewModelSet. That callback hands
' the view model's attributes to the "AttributeViewModel" resource. For five attribute types it
' then builds new per-attribute follow lists, which it publishes through AllAttributes so bindings
' refresh via PropertyChanged.
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo
Imports System.Windows
Imports System.Windows.Controls
Imports System.ComponentModel

Namespace Schedule.Rules
Partial Public Class CharacteristicFollowRulesControl : Inherits UserControl
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Shadows Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Private Shared Sub ViewModelSet(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim _control = TryCast(d, CharacteristicFollowRulesControl)
        If _control IsNot Nothing Then
            ' Runs before the type check, so the resource is updated even for types that return
            ' early; a Nothing view model passes Nothing.
            _control.Resources("AttributeViewModel").AllAttributes = _control.AttributeViewModel?.AllAttributes
            If _control?.AttributeViewModel IsNot Nothing Then
                With _control.AttributeViewModel
                    ' Only DayPart, ActiveVoice, Model, Station and Regions go on; any other type
                    ' returns and leaves AllAttributes as it was.
                    Select Case .AttributeType
                        Case AttributesTypeEnum.DayPart
                        Case AttributesTypeEnum.ActiveVoice
                        Case AttributesTypeEnum.Model
                        Case AttributesTypeEnum.Station
                        Case AttributesTypeEnum.Regions
                        Case Else
                            Return
                    End Select

                    Dim _listOfAttributes = New List(Of AttributeDetails)
                    For Each item In .AllAttributes
                        Dim _newAttributeListing = New AttributeDetails(item.Attribute)

                        ' Copies CanBeFollowedBy into a new list so the self entry added below
                        ' does not change the view model's item.
                        Dim _ListOfAllatt = New List(Of AttributeDetails.CanFollowClass)(item.CanBeFollowedBy)

                        ' If the attribute is absent from its own follow list, it is added as
                        ' selected and not selectable; an existing self entry is kept unchanged.
                        If Not _ListOfAllatt.Any(Function(ByVal [class] As AttributeDetails.CanFollowClass) [class].Attribute.AttributeNumber = item.Attribute.AttributeNumber) Then
                            _ListOfAllatt.Add(New AttributeDetails.CanFollowClass With {.Attribute = item.Attribute, .IsSelected = True, .IsNotSelectable = True})
                        End If

                        ' Sorts by AttributeNumber, e.g. followers 5 and 2 plus self entry 3
                        ' become 2, 3, 5.
                        _newAttributeListing.CanBeFollowedBy = _ListOfAllatt.OrderBy(Function(canFollow) canFollow.Attribute.AttributeNumber).ToList
                        _listOfAttributes.Add(_newAttributeListing)
                    Next
                    _control.AllAttributes = _listOfAttributes
                End With
            End If
        End If
    End Sub

    Private _AllAttributes As List(Of AttributeDetails)

    Public Property AllAttributes() As List(Of AttributeDetails)
        Get
            Return _AllAttributes
        End Get

        Set(ByVal value As List(Of AttributeDetails))
            ' Lists compare by reference, so each rebuilt list raises the notification; assigning
            ' Nothing while already Nothing also notifies.
            If (Me._AllAttributes Is Nothing OrElse Not Me._AllAttributes.Equals(value)) Then
                Me._AllAttributes = value
                Me.NotifyPropertyChanged("AllAttributes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The callback makes each new view model rebuild AllAttributes.
    ''' </summary>
    Public Shared ReadOnly AttributeViewModelProperty As DependencyProperty = DependencyProperty.Register("AttributeViewModel", GetType(AttributeTypeViewModel), GetType(CharacteristicFollowRulesControl), New PropertyMetadata(AddressOf ViewModelSet))

    Public Property AttributeViewModel As AttributeTypeViewModel
        Get
            Return Me.GetValue(AttributeViewModelProperty)
        End Get
        Set(ByVal value As AttributeTypeViewModel)
            Me.SetValue(AttributeViewModelProperty, value)
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
End Namespace
