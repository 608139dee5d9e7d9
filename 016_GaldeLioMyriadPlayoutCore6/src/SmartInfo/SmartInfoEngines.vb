' Keeps one SmartInfoEngine per engine id and builds each one lazily on first request. All engines
' share the database, settings and download flag given to the constructor. GetEngine checks the
' cache and calls the overridable GetNewEngine only on a miss, so a subclass can supply its own
' engine type.
Imports System.Collections.Generic
Imports GaldeLio.MyriadDatabaseCore6

Namespace SmartInfo

	Public Class SmartInfoEngines

        Public Shared RemoteEditServerMode As Boolean

#Region "Properties"
        Public Property MyriadDatabaseBasic As MyriadDatabaseBase
        Public Property DownloadItemInformation As Boolean
        Public Property Settings As DatabaseSettings.SmartInfoSettings

        ''' <summary>
        ''' Cache keyed by engine id. Entries are added only by GetEngine and are never removed
        ''' here.
        ''' </summary>
        Public ReadOnly Property Engines As Dictionary(Of Integer, SmartInfoEngine) = New Dictionary(Of Integer, SmartInfoEngine)

#End Region


        Public Sub New(ByVal database As MyriadDatabaseBase, settings As DatabaseSettings.SmartInfoSettings, downloadInformation As Boolean)
            MyriadDatabaseBasic = database
            Me.Settings = settings
            Me.DownloadItemInformation = downloadInformation
        End Sub

        ''' <summary>
        ''' On a miss, creates the engine and stores it. Later calls with the same engineId return
        ''' that instance even if stationId or silentMode differ, because those arguments only
        ''' affect the first creation.
        ''' </summary>
        Public Function GetEngine(engineId As Integer, stationId As Integer, silentMode As Boolean) As SmartInfoEngine

            Dim engine As SmartInfoEngine = Nothing

            If Engines.TryGetValue(engineId, engine) = False Then
                engine = GetNewEngine(MyriadDatabaseBasic, stationId, Me.Settings, Me.DownloadItemInformation, silentMode)

                Engines(engineId) = engine
            End If

            Return engine

        End Function

        ''' <summary>
        ''' Factory hook that GetEngine calls once per new engine id. Subclasses override it to
        ''' return a derived engine.
        ''' </summary>
        Protected Overridable Function GetNewEngine(ByVal database As MyriadDatabaseBase, ByVal stationId As Integer, settings As DatabaseSettings.SmartInfoSettings, downloadInformation As Boolean, silentMode As Boolean) As SmartInfoEngine
            Return New SmartInfoEngine(MyriadDatabaseBasic, stationId, Me.Settings, Me.DownloadItemInformation, silentMode)
        End Function

    End Class

End Namespace
