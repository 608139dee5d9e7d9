' Supplies WPF pieces for a media editor: a multi-value converter that turns an attribute number
' into that attribute's description, and two user controls that a host binds to a
' SmoothEditViewModel. The converter reads the attribute number and the station attribute list
' together from a MultiBinding, so it must be refreshed whenever either source changes. The
' categorisation control also takes the current user and exposes a command whose only effect is to
' raise ShowSchedulingRestrictionsClicked for a subscriber to handle.
Imports GaldeLio.Common6.UI
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.ComponentModel
Imports Prism.Commands

''' <summary>
''' Expects values(0) to be the attribute number and values(1) to be the list of station attributes
''' to search.
''' </summary>
Public Class MediaEditorAttributeNameConverter

    Implements IMultiValueConverter

    Public Function Convert(ByVal values() As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        ' Any other input, such as fewer than two values, a non-numeric number or a different list
        ' type, gives UnsetValue, so the binding falls back to its FallbackValue.
        If values Is Nothing OrElse values.Count < 2 OrElse
            Not IsNumeric(values(0)) OrElse Not TypeOf (values(1)) Is IList(Of StationAttribute) Then
            Return DependencyProperty.UnsetValue
        Else
            ' IsNumeric accepts numeric strings, and CInt rounds them, so "3.6" becomes 4 and
            ' matches attribute 4.
            Dim attributeNumber = CInt(values(0))
            Dim stationAttributes = TryCast(values(1), IList(Of StationAttribute))
            If stationAttributes IsNot Nothing Then
                ' When several attributes share a number, the first one in list order supplies the
                ' description.
                Dim attribute = stationAttributes.FirstOrDefault(Function(f) f.AttributeNumber = attributeNumber)
                If attribute IsNot Nothing Then
                    Return attribute.Description
                End If
            End If
            ' A valid list with no matching number gives Nothing rather than UnsetValue, so the
            ' bound text is empty and no fallback is used.
            Return Nothing
        End If
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
        ' Only one-way bindings can use this converter, because writing a value back throws.
        Throw New System.NotImplementedException
    End Function

End Class

Public Class MediaEditorCategorisationControl

    Inherits UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'The public interface
    'INotifyPropertyChanged interface - fire this event whenever a property of this class changes
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    'Fire the property changed event
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        ' With no subscribers, RaiseEvent does nothing; the dependency properties below do not
        ' call this method.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Defaults to Nothing until a binding or the host sets it; the XAML bindings of the control
    ''' read from it.
    ''' </summary>
    Public Shared ReadOnly ViewModelProperty As DependencyProperty = DependencyProperty.Register("ViewModel", GetType(SmoothEdit.SmoothEditViewModel), GetType(MediaEditorCategorisationControl), New PropertyMetadata(Nothing))
    Public Property ViewModel() As SmoothEdit.SmoothEditViewModel
        Get
            ' GetValue returns Object, which is narrowed implicitly to the property type.
            Return Me.GetValue(ViewModelProperty)
        End Get
        Set(ByVal value As SmoothEdit.SmoothEditViewModel)
            Me.SetValue(ViewModelProperty, value)
        End Set
    End Property

    Public Shared ReadOnly CurrentUserProperty As DependencyProperty = DependencyProperty.Register("CurrentUser", GetType(MyriadDatabaseCore6.MyriadUser), GetType(MediaEditorCategorisationControl), New PropertyMetadata(Nothing))
    Public Property CurrentUser() As MyriadDatabaseCore6.MyriadUser
        Get
            Return Me.GetValue(CurrentUserProperty)
        End Get
        Set(ByVal value As MyriadDatabaseCore6.MyriadUser)
            Me.SetValue(CurrentUserProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Built with only an execute delegate, so Prism's CanExecute always returns True and the
    ''' command is always enabled.
    ''' </summary>
    Private _ShowSchedulingRestrictionsCommand As DelegateCommand = New DelegateCommand(AddressOf ShowSchedulingRestrictions)
    Public ReadOnly Property ShowSchedulingRestrictionsCommand As DelegateCommand
        Get
            Return _ShowSchedulingRestrictionsCommand
        End Get
    End Property

    Private Sub ShowSchedulingRestrictions()
        ' Any exception thrown by a subscriber is caught and discarded, so executing the command
        ' never fails back to the bound button.
        Try
            RaiseEvent ShowSchedulingRestrictionsClicked(Me, EventArgs.Empty)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Raised only through ShowSchedulingRestrictionsCommand, always with EventArgs.Empty.
    ''' </summary>
    Public Event ShowSchedulingRestrictionsClicked(ByVal sender As Object, ByVal e As EventArgs)

End Class
Partial Public Class MediaEditorStreamDetailsControl
    Inherits UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'The public interface
    'INotifyPropertyChanged interface - fire this event whenever a property of this class changes
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    'Fire the property changed event
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Registered against this control's own type, so it does not clash with the categorisation
    ''' control's ViewModel property of the same name.
    ''' </summary>
    Public Shared ReadOnly ViewModelProperty As DependencyProperty = DependencyProperty.Register("ViewModel", GetType(SmoothEdit.SmoothEditViewModel), GetType(MediaEditorStreamDetailsControl), New PropertyMetadata(Nothing))
    Public Property ViewModel() As SmoothEdit.SmoothEditViewModel
        Get
            Return Me.GetValue(ViewModelProperty)
        End Get
        Set(ByVal value As SmoothEdit.SmoothEditViewModel)
            Me.SetValue(ViewModelProperty, value)
        End Set
    End Property


End Class
