Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Asks the user for one line of text, letting through only the characters its
''' <see cref="GoodInputBoxParams"/> allow, up to their maximum length.
''' </summary>
Public Class GoodInputbox

    Public Sub New()
        InitializeComponent()
    End Sub

    Private _Parameters As New GoodInputBoxParams

    Public Property Parameters As GoodInputBoxParams
        Get
            Return _Parameters
        End Get
        Set(value As GoodInputBoxParams)
            _Parameters = If(value, New GoodInputBoxParams)
            AnswerTextBox.MaxLength = _Parameters.MaxAnswerLength
            AnswerPasswordBox.MaxLength = _Parameters.MaxAnswerLength
            AnswerTextBox.Visibility = If(_Parameters.IsPassword, Visibility.Collapsed, Visibility.Visible)
            AnswerPasswordBox.Visibility = If(_Parameters.IsPassword, Visibility.Visible, Visibility.Collapsed)
        End Set
    End Property

    Public Property PromptText As String
        Get
            Return PromptTextBlock.Text
        End Get
        Set(value As String)
            PromptTextBlock.Text = value
        End Set
    End Property

    Public Property AnswerText As String
        Get
            Return If(_Parameters.IsPassword, AnswerPasswordBox.Password, AnswerTextBox.Text)
        End Get
        Set(value As String)
            AnswerTextBox.Text = value
            AnswerPasswordBox.Password = value
            AnswerTextBox.SelectAll()
        End Set
    End Property

    ''' <summary>
    ''' Asks the question; on OK the answer holds the text entered and True is returned.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal question As String, ByRef answer As String, ByVal defaultAnswer As String, ByVal title As String, ByVal parameters As GoodInputBoxParams) As Boolean
        Return Show(Nothing, question, answer, defaultAnswer, title, parameters)
    End Function

    ''' <summary>
    ''' Asks the question over the window that holds owner.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal owner As DependencyObject, ByVal question As String, ByRef answer As String, ByVal defaultAnswer As String, ByVal title As String, Optional ByVal parameters As GoodInputBoxParams = Nothing) As Boolean
        Dim box As New GoodInputbox With {.Parameters = If(parameters, New GoodInputBoxParams), .PromptText = question, .Title = title, .AnswerText = defaultAnswer}
        DialogOwner.SetOwner(box, owner)

        If box.ShowDialog() = True Then
            answer = box.AnswerText
            Return True
        End If
        Return False
    End Function

    Private Sub AnswerTextBox_PreviewTextInput(sender As Object, e As TextCompositionEventArgs) Handles AnswerTextBox.PreviewTextInput
        ' The text as it would stand after the input must still pass the rule.
        Dim proposed As String = AnswerTextBox.Text.Remove(AnswerTextBox.SelectionStart, AnswerTextBox.SelectionLength).Insert(AnswerTextBox.SelectionStart, e.Text)
        e.Handled = Not _Parameters.IsTextAllowed(proposed)
    End Sub

    Private Sub AnswerTextBox_Pasting(sender As Object, e As DataObjectPastingEventArgs)
        Dim pasted As String = TryCast(e.DataObject.GetData(GetType(String)), String)
        If pasted Is Nothing OrElse Not _Parameters.IsTextAllowed(pasted) Then e.CancelCommand()
    End Sub

    Private Sub GoodInputbox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        DataObject.AddPastingHandler(AnswerTextBox, AddressOf AnswerTextBox_Pasting)
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        DialogResult = True
    End Sub

End Class
