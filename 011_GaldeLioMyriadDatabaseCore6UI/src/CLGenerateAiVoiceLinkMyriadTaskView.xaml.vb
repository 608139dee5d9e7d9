' Provides the editing view for a task that generates AI voice links. The constructor loads
' GenerateAiVoiceLinksTaskParams from the task's JSON parameter string, uses defaults on failure,
' and then sets the generate mode to Create. After the host assigns MyriadDatabase,
' InitialiseViewAsync fills AllStationInfos with the enabled stations, so the database must be set
' before that call. ValidateTaskParams compares the start and end expressions from the two date
' offset controls, and only when they are in order does it store the expressions themselves into
' the parameters.
Option Explicit On
Option Strict On
Option Infer Off

Imports GaldeLio.Localisation
Imports System.Threading.Tasks
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports Newtonsoft.Json
Imports System.ComponentModel


Public Class CLGenerateAiVoiceLinkMyriadTaskView
    Implements IMyriadTaskView
    Implements INotifyPropertyChanged

#Region "01000 Property NotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub
#End Region

#Region "01600 Constructors"
    Sub New(ByVal taskInfo As MyriadTaskInfo)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try

            ' When taskInfo is Nothing or deserializing gives Nothing, the If falls back to fresh
            ' default parameters, so _taskParams is never left empty after construction.
            TaskParams = If(JsonConvert.DeserializeObject(Of GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams)(taskInfo?.ParamsString), New GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams)

        Catch ex As Exception

            ' A deserialization exception, such as from malformed JSON, is swallowed, and the view
            ' starts from defaults instead.
            TaskParams = New GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams

        End Try
        ' This runs after either branch, so any mode stored in the JSON is overridden. Because it
        ' writes the field directly, no PropertyChanged is raised for the change.
        _taskParams.GenerateMode = GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams.GenerateModeEnum.Create

    End Sub
#End Region

#Region "02001 Property MyriadDatabase As MyriadDatabase"
    Private _MyriadDatabase As MyriadDatabase
    ''' <summary>
    ''' No change notification is raised here, unlike the neighbouring properties.
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(ByVal value As MyriadDatabase)
            _MyriadDatabase = value
        End Set
    End Property
#End Region

#Region "02002 Property CurrentUser As MyriadUser"
    Private _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(ByVal value As MyriadUser)
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property
#End Region

#Region "02004 Property DirectoryDatabase As DirectoryDatabase"
    Private _DirectoryDatabase As DirectoryDatabase
    Public Property DirectoryDatabase As DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(ByVal value As DirectoryDatabase)
            If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(value) Then
                _DirectoryDatabase = value
                NotifyPropertyChanged("DirectoryDatabase")
            End If
        End Set
    End Property
#End Region

#Region "01601 Property TaskParams As MyriadTaskParamsBase"
    Private _taskParams As GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams
    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _taskParams
        End Get
        Set(ByVal value As MyriadTaskParamsBase)
            ' A change is applied when the field is Nothing or Equals reports a different object.
            ' The cast accepts only GenerateAiVoiceLinksTaskParams or Nothing; any other subtype
            ' throws InvalidCastException.
            If _taskParams Is Nothing OrElse Not _taskParams.Equals(value) Then
                _taskParams = CType(value, GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams)
                NotifyPropertyChanged("TaskParams")
            End If
        End Set
    End Property
#End Region

#Region "01602 Property GenerateAiVoiceLinksTaskParams As GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams"
    ''' <summary>
    ''' Typed view of the same parameters object. The TaskParams setter announces only TaskParams,
    ''' so bindings on this property do not refresh when TaskParams is replaced.
    ''' </summary>
    Public ReadOnly Property GenerateAiVoiceLinksTaskParams As GenerateAiVoiceLinksMyriadTask.GenerateAiVoiceLinksTaskParams
        Get
            Return _taskParams
        End Get
    End Property
#End Region

#Region "01603 Property AllStationInfos As List(Of StationInfo)"
    Private _AllStationInfos As List(Of StationInfo)
    Public Property AllStationInfos As List(Of StationInfo)
        Get
            Return _AllStationInfos
        End Get
        Set(ByVal value As List(Of StationInfo))
            ' List Equals compares references, so assigning any new list instance raises a
            ' notification, even if it holds the same stations.
            If _AllStationInfos Is Nothing OrElse Not _AllStationInfos.Equals(value) Then
                _AllStationInfos = value
                NotifyPropertyChanged("AllStationInfos")

            End If

        End Set
    End Property
#End Region

#Region "01602 Sub ValidateTaskParams()"
    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams

        With _taskParams

            ' Both expressions are parsed into dates only so they can be compared; the parsed
            ' values are not stored.
            Dim st As DateTime = ModGeneral.ParseDate(DOCStartUtc.Expression)
            Dim et As DateTime = ModGeneral.ParseDate(DOCEndUtc.Expression)

            ' CompareTo is positive only when the start is later, so equal times pass. For
            ' example, a start that parses to 10:00 with an end of 09:00 throws, the two
            ' assignments below are skipped, and the parameters stay unchanged.
            If st.CompareTo(et) > 0 Then
                Throw New ArgumentException(Localisation.My.Resources.GeneralResources.StartTimeCannotBeAfterEndTimeText)
            End If


            ' We will only use date offset control day offset expressions for DOCStartUtc and DOCENdUtc for this Task View

            .FirstHourUtcString = DOCStartUtc.Expression
            ' The expression strings are stored, not the DateTimes parsed above, so the parameters
            ' keep the expressions as entered in the controls.
            .LastHourUtcString = DOCEndUtc.Expression

        End With

    End Sub
#End Region

#Region "01501 Sub InitialiseView ()"
    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync


        ' Completes at once, so the station list below is built on the caller's context without
        ' any real wait.
        Await Task.CompletedTask

        ' MyriadDatabase is used directly, so it must be assigned before this call. Each call
        ' builds a new list of the enabled stations, which always raises AllStationInfos through
        ' the setter's reference check.
        AllStationInfos = (From s In MyriadDatabase.Stations.Values Where s.IsEnabled).ToList


    End Function
#End Region

End Class
