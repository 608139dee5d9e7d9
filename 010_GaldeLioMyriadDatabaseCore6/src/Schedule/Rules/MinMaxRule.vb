' Defines a schedule rule that is identified by a RuleNumberEnum value, and its display name is
' the description of that value. Its settings object moves to and from JSON text through
' Newtonsoft.Json. GetSettings serializes it, SetSettings parses text and replaces the current
' object, and GetCopy chains the two to clone a rule. Change notifications raised by the settings
' object are passed on as a change to Summary.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json


Namespace Schedule.Rules
<DataContract()>
Public Class MinMaxRule
    Inherits RuleBase

#Region "Declarations"
    Private _RuleNumber As RuleNumberEnum

    Public Overrides ReadOnly Property RuleName As String
        Get
            Return EnumDescription(RuleNumber)
        End Get
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' RuleName is read from the rule number set here, so this value fixes the rule's name.
    ''' </summary>
    Public Sub New(MinMaxRuleNumber As RuleNumberEnum)
        RuleNumber = MinMaxRuleNumber
        Select Case MinMaxRuleNumber
            Case RuleNumberEnum.LinkTypeMinMaxSep, RuleNumberEnum.LinkGenderMinMaxSep, RuleNumberEnum.LinkTagMax,
                 RuleNumberEnum.SongCategoryMinMaxSep, RuleNumberEnum.SongGenderMinMaxSep, RuleNumberEnum.SongEraMinMaxSep
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' With no argument, RuleNumber stays at the enum's default value until a caller or the
    ''' serializer sets it.
    ''' </summary>
    Public Sub New()
        'for serialisation

    End Sub

#End Region

#Region "Public Properties"

    Public Overrides Property RuleNumber As RuleNumberEnum
        Get
            Return _RuleNumber
        End Get
        Set(ByVal Value As RuleNumberEnum)
            _RuleNumber = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Summary As String
        Get
            Select Case RuleNumber
                Case RuleNumberEnum.LinkTagMax, RuleNumberEnum.SongTagMax
                    Return ""
                Case Else
                    Return ""
            End Select
        End Get
    End Property

#End Region
#Region "Settings"
    Public Class MinMaxSettings
        Implements INotifyPropertyChanged

#Region "PROPERTYCHANGED EVENT HANDLING: CLASS MUST INHERIT FROM [System.ComponentModel.INotifyPropertyChanged]"

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#End Region


    End Class

    ''' <summary>
    ''' WithEvents attaches _Settings_PropertyChanged to whatever instance is assigned here, so
    ''' replacing the object moves the handler to the new one.
    ''' </summary>
    Private WithEvents _Settings As MinMaxSettings
    <DataMember()>
    Public Property Settings As MinMaxSettings
        Get
            ' Lazy creation means this getter never returns Nothing, even after Nothing was
            ' assigned.
            If _Settings Is Nothing Then
                _Settings = New MinMaxSettings
            End If
            Return _Settings
        End Get
        Set(value As MinMaxSettings)
            ' MinMaxSettings does not override Equals, so this compares references, and assigning
            ' the same instance raises no notification.
            If _Settings Is Nothing OrElse Not Equals(_Settings, value) Then
                _Settings = value
                NotifyPropertyChanged("Settings")
            End If
        End Set
    End Property
    Private Sub _Settings_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _Settings.PropertyChanged
        NotifyPropertyChanged("Summary")
    End Sub

    ''' <summary>
    ''' If parsing throws or yields Nothing, for example from the text "null", the current settings
    ''' stay unchanged and no error reaches the caller.
    ''' </summary>
    Public Overrides Sub SetSettings(value As String)
        Try
            Dim settings As MinMaxSettings = JsonConvert.DeserializeObject(Of MinMaxSettings)(value)
            If settings IsNot Nothing Then
                Me.Settings = settings
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Function GetSettings() As String
        Return JsonConvert.SerializeObject(Settings)
    End Function
#End Region

#Region "Public Functions"

    ''' <summary>
    ''' The settings go out as JSON and come back as a new object, so the copy and the original
    ''' never share a settings instance.
    ''' </summary>
    Public Overrides Function GetCopy() As RuleBase
        Dim result As New MinMaxRule(Me.RuleNumber)
        result.IsBreakable = Me.IsBreakable
        result.SetSettings(Me.GetSettings)
        Return result
    End Function

#End Region


End Class
End Namespace
