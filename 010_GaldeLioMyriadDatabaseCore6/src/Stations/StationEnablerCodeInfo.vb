Imports System.Runtime.Serialization
Imports GaldeLio.Common6

Namespace Stations
    ''' <summary>
    ''' What a station's enabler code allows, read from its licence's features code: entries
    ''' separated by commas, each a feature name of EnablerCodeFeaturesFlags or a setting
    ''' name=value (station, expires, exports, subscription, cloudsubscription, mode).
    ''' </summary>
    <DataContract>
    Public Class StationEnablerCodeInfo

        Public Sub New()
        End Sub

        Public Sub New(manager As Licensing6.LicenseManager)
            Me.New(manager.FeaturesCode)
        End Sub

        Public Sub New(featuresCode As String)
            Me.LastReadDateUtc = DateTime.UtcNow
            Me.MyriadDatabaseModeMyriadAvailable = True
            Me.MyriadDatabaseModeThirdPartyAvailable = True
            For Each entry In If(featuresCode, "").Split(","c)
                Dim item = entry.Trim
                If item = "" Then Continue For
                Dim pos = item.IndexOf("="c)
                If pos < 0 Then
                    Dim flag As EnablerCodeFeaturesFlags
                    If [Enum].TryParse(item, True, flag) Then Me.Features = Me.Features Or flag
                    Continue For
                End If
                Dim value = item.Substring(pos + 1).Trim
                Select Case item.Substring(0, pos).Trim.ToLowerInvariant
                    Case "station"
                        Me.StationName = value
                    Case "expires"
                        Dim expiry As Date
                        If Date.TryParse(value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal Or Globalization.DateTimeStyles.AssumeUniversal, expiry) Then Me.ExpiryDateUtc = expiry
                    Case "exports"
                        Integer.TryParse(value, Me.MyriadScheduleExportFormatCount)
                    Case "subscription"
                        [Enum].TryParse(value, True, Me.MyriadSubscription)
                    Case "cloudsubscription"
                        [Enum].TryParse(value, True, Me.MyriadCloudSubscription)
                    Case "mode"
                        ' A mode names the only database mode the station may use.
                        Me.MyriadDatabaseModeMyriadAvailable = value.Equals("Myriad", StringComparison.OrdinalIgnoreCase)
                        Me.MyriadDatabaseModeThirdPartyAvailable = value.Equals("ThirdParty", StringComparison.OrdinalIgnoreCase)
                End Select
            Next
        End Sub

        <DataMember> Public Property LastReadDateUtc As Date
        <DataMember> Public Property Features As EnablerCodeFeaturesFlags
        <DataMember> Public Property StationName As String
        <DataMember> Public Property ExpiryDateUtc As Date?
        <DataMember> Public Property MyriadScheduleExportFormatCount As Integer = 1
        <DataMember> Public Property MyriadSubscription As MyriadSubscriptionEnum
        <DataMember> Public Property MyriadCloudSubscription As MyriadCloudSubscriptionEnum
        <DataMember> Public Property MyriadDatabaseModeMyriadAvailable As Boolean
        <DataMember> Public Property MyriadDatabaseModeThirdPartyAvailable As Boolean

        Public ReadOnly Property HasExpired As Boolean
            Get
                Return Me.ExpiryDateUtc.HasValue AndAlso Me.ExpiryDateUtc.Value < DateTime.UtcNow
            End Get
        End Property

        Public ReadOnly Property IsMyriadSubscription As Boolean
            Get
                Return Me.MyriadSubscription <> MyriadSubscriptionEnum.None
            End Get
        End Property

        Public ReadOnly Property IsMyriadCloudSubscription As Boolean
            Get
                Return Me.MyriadCloudSubscription <> MyriadCloudSubscriptionEnum.None
            End Get
        End Property

        ''' <summary>
        ''' An expired code enables nothing.
        ''' </summary>
        Public Function HasAllFeaturesEnabled(features As EnablerCodeFeaturesFlags) As Boolean
            Return Not Me.HasExpired AndAlso (Me.Features And features) = features
        End Function

        Public Function HasAnyFeaturesEnabled(features As EnablerCodeFeaturesFlags) As Boolean
            Return Not Me.HasExpired AndAlso (Me.Features And features) <> EnablerCodeFeaturesFlags.None
        End Function

        ''' <summary>
        ''' The enabled features' names, comma separated.
        ''' </summary>
        Public ReadOnly Property AvailableFeaturesLine As String
            Get
                Dim names As New List(Of String)
                For Each flag As EnablerCodeFeaturesFlags In [Enum].GetValues(GetType(EnablerCodeFeaturesFlags))
                    If flag <> EnablerCodeFeaturesFlags.None AndAlso (Me.Features And flag) = flag Then
                        Dim name = flag.EnumName
                        If Not names.Contains(name) Then names.Add(name)
                    End If
                Next
                Return String.Join(", ", names)
            End Get
        End Property

        Public ReadOnly Property PlayoutRemotePro As Boolean
            Get
                Return HasAllFeaturesEnabled(EnablerCodeFeaturesFlags.PlayoutRemotePro)
            End Get
        End Property

        Public ReadOnly Property AnywherePro As Boolean
            Get
                Return HasAllFeaturesEnabled(EnablerCodeFeaturesFlags.AnywherePro)
            End Get
        End Property

        Public ReadOnly Property AnywherePlus As Boolean
            Get
                Return HasAllFeaturesEnabled(EnablerCodeFeaturesFlags.AnywherePlus)
            End Get
        End Property

        Public ReadOnly Property SchedulePlus As Boolean
            Get
                Return HasAllFeaturesEnabled(EnablerCodeFeaturesFlags.SchedulePlus)
            End Get
        End Property

        Public ReadOnly Property MultiStationVoiceTracking As Boolean
            Get
                Return HasAllFeaturesEnabled(EnablerCodeFeaturesFlags.MultiStationVoiceTracking)
            End Get
        End Property

        Public ReadOnly Property ListenerRequests As Boolean
            Get
                Return HasAllFeaturesEnabled(EnablerCodeFeaturesFlags.ListenerRequests)
            End Get
        End Property

        ''' <summary>
        ''' Voice tracking comes with every code that has not expired.
        ''' </summary>
        Public ReadOnly Property VoiceTracking As Boolean
            Get
                Return Not Me.HasExpired
            End Get
        End Property
    End Class
End Namespace
