' Serves read-only Web API endpoints that report the capture application's state: a status
' snapshot of every news source, version details and the profile name. GetStatus reads the process
' start time, then copies each source's fields from the capture engine into a NewsSourceStatus
' entry. Any exception inside it becomes a failure ApplicationStatus instead of an HTTP error.
' Each endpoint requires an API key without write permission, plus authorization.
Imports System.ComponentModel.DataAnnotations
Imports System.Text.Json.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources
Imports GaldeLio.MyriadMediaEngineCore6.Connections
Imports NetSparkle.Enums
Imports Newtonsoft.Json.Converters
Imports System.Web.Http

Namespace Capture

    Public Class ApplicationController
        Inherits ApiController

        ''' <summary>
        ''' Response body for GetStatus. The parameterless constructor is for a normal snapshot, and
        ''' the exception constructors pass the failure on to the base class.
        ''' </summary>
        Public Class ApplicationStatus
            Inherits GaldeLio.Common6.ApplicationStatusBase
            Public Property Sources As New List(Of NewsSourceStatus)
            Public Property ApplicationStartTimeUtc As DateTime

            Public Sub New()

            End Sub

            Public Sub New(Ex As Exception)
                MyBase.New(Ex)
            End Sub

            Public Sub New(failMessage As String, Ex As Exception)
                MyBase.New(failMessage, Ex)
            End Sub

            ''' <summary>
            ''' Per-source row. The import date and next-check time are strings and stay null when
            ''' they do not apply.
            ''' </summary>
            Public Class NewsSourceStatus
                Public Property Name As String
                Public Property Reference As String
                Public Property IsEnabled As Boolean
                Public Property LastCapturedStoryTitle As String
                ''' <summary>
                ''' Stays 0 when the source has never imported successfully.
                ''' </summary>
                Public Property LastImportMediaId As Integer
                Public Property LastImportDateUtc As String

                Public Property TimeToNextCheck As String

                ''' <summary>
                ''' Newtonsoft writes the status as its enum name rather than its number, and
                ''' EnumDataType limits validation to values of NewsSource.StatusEnum.
                ''' </summary>
                <Global.Newtonsoft.Json.JsonConverter(GetType(StringEnumConverter))>
                <EnumDataType(GetType(NewsSource.StatusEnum))>
                Public Property Status As NewsSource.StatusEnum
            End Class
        End Class

        ''' <summary>
        ''' Tracks events against this controller instance; only GetVersion reports to it.
        ''' </summary>
        ReadOnly MetricsWatcher As ObjectWatcher = New ObjectWatcher(Me)

        <AuthorizeByApiKey(NeedsWritePermission:=False)>
        <Authorize>
        <HttpGet>
        Public Function GetStatus() As ApplicationStatus
            Try
                Dim status = New ApplicationStatus()
                status.InitialiseProperties()

                ' Using releases the process handle. StartTime is local time, so it is converted
                ' to UTC here.
                Using p = Process.GetCurrentProcess()
                    status.ApplicationStartTimeUtc = p.StartTime.ToUniversalTime()
                End Using

                ' ToList walks a copy of the source list, so sources added or removed during the
                ' loop do not break the enumeration.
                For Each s In My.Application?.CaptureEngine?.Sources.ToList
                    Dim st = New ApplicationStatus.NewsSourceStatus() With {.Name = s.Name,
                                                                            .Reference = s.Reference,
                                                                            .IsEnabled = s.IsEnabled,
                                                                            .LastCapturedStoryTitle = s.LastCapturedStoryTitle}
                    If s.LastSuccessfulImportMediaId.HasValue Then st.LastImportMediaId = s.LastSuccessfulImportMediaId.Value
                    st.Status = s.Status
                    st.LastImportDateUtc = If(s.LastSuccessfulImportDateUtc.HasValue, CStr(s.LastSuccessfulImportDateUtc.Value), Nothing)
                    ' Disabled sources are not waiting for a check, so they report null instead of
                    ' a countdown.
                    st.TimeToNextCheck = If(s.IsEnabled, s.TimeToNextCheck, Nothing)
                    status.Sources.Add(st)
                Next
                Return status
            Catch ex As Exception
                ' The caller still gets a status object, carrying this message and the exception.
                Return New ApplicationStatus("Could not read Application Status", ex)
            End Try
        End Function

        ''' <summary>
        '''     Gets the version of the Application
        ''' </summary>
        ''' <returns></returns>
        <HttpGet>
        <AuthorizeByApiKey(NeedsWritePermission:=False)>
        <Authorize>
        Public Function GetVersion() As ObjectResult(Of ApplicationVersion)
            Debug.EnterMethod()
            MetricsWatcher.TrackEvent(NameOf(GetVersion))
            Try
                ' ProductVersion in the file's version resource is the informational version,
                ' which can differ from the assembly version read on the next lines.
                Dim manifest = FileVersionInfo.GetVersionInfo(Application.ResourceAssembly.Location)
                Dim av As New ApplicationVersion
                av.AssemblyVersion = My.Application.Info.Version
                av.InformationVersion = manifest.ProductVersion
                av.FileVersion = manifest.FileVersion
                Debug.ExitMethod()
                Return New ObjectResult(Of ApplicationVersion)(av)
            Catch ex As Exception
                Debug.ReportError("failed to return version", ex, True)
                Debug.ExitMethod("failed")
                ' The error has already been reported, so the caller gets Nothing rather than a
                ' partial version object.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        '''     Gets the name of the Broadcaster, which is ideally included in the
        '''     Stream Title
        ''' </summary>
        ''' <returns></returns>
        <AuthorizeByApiKey(NeedsWritePermission:=False)>
        <Authorize>
        <HttpGet>
        Public Function GetProfileName() As StringResult
            ' The null-conditional chain yields Nothing when the application or its shared
            ' settings are absent.
            Return New StringResult(My.Application?.SharedSettings?.ProfileName)
        End Function

    End Class
End Namespace
