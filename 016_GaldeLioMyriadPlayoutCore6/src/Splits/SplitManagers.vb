Namespace Splits
    ''' <summary>
    ''' Provides static methods to create and maintain a static list of all SplitManager objects, keyed by the ExternalReference unique string
    ''' </summary>
    ''' <remarks>
    ''' This contains static methods to access the single common list of all defined LocalSplitManager objects.  The list is initially empty.
    ''' To populate the list, use the AddManager method with the SplitManager being added.
    ''' Existing SplitManager objects can be removed from the list and accessed by ExternalReference
    ''' 
    ''' One approach that makes sense for this class is to use the database to check the ID value indicating the routing type, 
    ''' and if it is Split, add the ID, ExternalReference and Address to a new SplitManager object, add that to the AllSplitManagers
    ''' list, and retain a reference to use as required.
    ''' </remarks>
    Public Class SplitManagers

        ''' <summary>
        ''' Shared by every caller in the process and empty until AddManager is called. String keys
        ''' use the default ordinal, case-sensitive comparison.
        ''' </summary>
        Private Shared ReadOnly AllSplitManagers As New Generic.Dictionary(Of String, GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager)

        ''' <summary>
        ''' Only shared members are used, so no instances can be created.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Copies and returns a list of all LocalSplitManager objects
        ''' </summary>
        ''' <returns>Copy of thecurrent list of LocalSplitManager objects</returns>
        Public Shared Function GetAllSplitManagers() As List(Of GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager)
            ' Returns a snapshot, so adding to or removing from the returned list leaves the
            ' registry unchanged. Order is not guaranteed.
            Return AllSplitManagers.Values.ToList
        End Function

        ''' <summary>
        ''' Adds a SplitManager object to the AllSplitManagers list, keyed by the ExternalReference object
        ''' </summary>
        ''' <param name="manager">SplitManager object to add</param>
        ''' <returns>True if the new LocalSplitManager object is added, false if the ExternalReference is already exists on the AllSplitManagers list</returns>
        Public Shared Function AddManager(ByVal manager As GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager) As Boolean
            ' A missing manager is rejected with False rather than an exception.
            If manager Is Nothing Then Return False
            ' The first manager registered under a reference is kept, and later ones with the same
            ' reference are refused. A null ExternalReference makes the dictionary throw
            ' ArgumentNullException.
            If AllSplitManagers.ContainsKey(manager.ExternalReference) Then
                Return False
            Else
                AllSplitManagers.Add(manager.ExternalReference, manager)
                Return True
            End If
        End Function

        ''' <summary>
        ''' Removes the SplitManager object from the AllSplitManagers list that has the ExternalReference value provided
        ''' </summary>
        ''' <param name="externalReference">Unique identifying string of the LocalSplitManager to remove from the AllSplitManagers list</param>
        ''' <returns>True if the LocalSplitManager with the ExternalReference value provided was removed from the AllSplitManagers list successfully</returns>
        Public Shared Function RemoveManager(ByVal externalReference As String) As Boolean
            ' Returns False when no manager has this reference. A null reference throws.
            Return AllSplitManagers.Remove(externalReference)
        End Function

        ''' <summary>
        ''' Retrieves the SplitManager from the AllSplitManagers list that has the ExternalReference unique identifier entered
        ''' </summary>
        ''' <param name="externalReference">Unique ExternalReference of the SplitManager requested</param>
        ''' <returns>Valid SplitManager object if found, null if not</returns>
        Public Shared Function GetManager(ByVal externalReference As String) As GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager
            Dim value As GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager = Nothing
            ' A null reference throws, while an unknown one returns Nothing.
            If AllSplitManagers.TryGetValue(externalReference, value) Then
                Return value
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Searches for a SplitManager object with the ExternalReference matching that provided and, if found, returns that object.  
        ''' If not found and the settings for this StationID are valid with a routing type of Split, creates a new 
        ''' SplitManager object with that ExternalReference value, adds the SplitManager object to the 
        ''' AllSplitManagers list and returns the new object.
        ''' </summary>
        ''' <param name="database">MyriadDatabase object that provides access to the MyriadDatabase.db3 database</param>
        ''' <param name="externalReference">Unique ExternalReference for both the SplitManager and the associated stationID</param>
        ''' <param name="stationID">Station ID to use when checking if a new SplitManager needs to be created</param>
        ''' <returns>Valid SplitManager object whether found or added, null if no object found and one cannot be added or the station, settings or routing type are invalid</returns>
        Public Shared Function GetOrCreateManager(ByVal database As GaldeLio.MyriadDatabaseCore6.MyriadDatabase, ByVal externalReference As String, ByVal stationID As Integer) As GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager
            Dim result As GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager = Nothing
            ' An existing entry is returned without looking at stationID or the database, so
            ' stationID only matters when a manager is first created.
            If AllSplitManagers.TryGetValue(externalReference, result) Then Return result

            ' A null database gives null settings and ends in Nothing below.
            Dim settings = database?.GetStationSettings(stationID, True)
            ' Covers both missing station settings and settings without a Split section.
            If settings?.Split Is Nothing Then Return Nothing
            Select Case settings.Split.SplitType

                Case GaldeLio.MyriadDatabaseCore6.StationSettings.SplitSettingsClass.SplitTypeEnum.Local
                    result = New BasicSplitManager(stationID, settings.Split)

                Case GaldeLio.MyriadDatabaseCore6.StationSettings.SplitSettingsClass.SplitTypeEnum.MySQL
                    result = New SplitManager(stationID, settings.Split)

                ' Other split types create nothing and leave the registry unchanged.
                Case Else
                    Return Nothing
            End Select
            ' If a manager with the new manager's ExternalReference is already registered, the new
            ' one is discarded and Nothing is returned, not the registered one.
            If AddManager(result) Then
                Return result
            Else
                Return Nothing
            End If
        End Function

    End Class
End Namespace
