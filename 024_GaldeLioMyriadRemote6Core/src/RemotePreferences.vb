Imports System.Collections.Concurrent
Imports System.IO
Imports System.Timers
Imports GaldeLio.Common6
Imports GaldeLio.Localisation
Imports Newtonsoft.Json

''' <summary>
''' Remote implementation of GaldeLio preferences.
''' Schedules writes to file after 5 seconds of inactivity.
''' </summary>
Public Class RemotePreferences

    ''' <summary>
    ''' Keys ignore case under the invariant culture, so "Volume" and "volume" are the same
    ''' preference.
    ''' </summary>
    Private _PreferenceStrings As ConcurrentDictionary(Of String, String) = New ConcurrentDictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
    Private _PreferenceNumbers As ConcurrentDictionary(Of String, Double) = New ConcurrentDictionary(Of String, Double)(StringComparer.InvariantCultureIgnoreCase)

    ''' <summary>
    ''' A dictionary of preference values.
    ''' </summary>
    Public Property PreferenceStrings As ConcurrentDictionary(Of String, String)
        Get
            Return _PreferenceStrings
        End Get
        Set(value As ConcurrentDictionary(Of String, String))
            ' Nothing, for example from a null JSON property, is replaced by an empty dictionary
            ' with the same comparer, so the getter never returns Nothing. A dictionary passed in
            ' keeps whatever comparer it was built with.
            If value Is Nothing Then
                _PreferenceStrings = New ConcurrentDictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
            Else
                _PreferenceStrings = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A dictionary of preference values.
    ''' </summary>
    Public Property PreferenceNumbers As ConcurrentDictionary(Of String, Double)
        Get
            Return _PreferenceNumbers
        End Get
        Set(value As ConcurrentDictionary(Of String, Double))
            If value Is Nothing Then
                _PreferenceNumbers = New ConcurrentDictionary(Of String, Double)(StringComparer.InvariantCultureIgnoreCase)
            Else
                _PreferenceNumbers = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The path and file name of the preference file.
    ''' </summary>
    <JsonIgnore>
    Public FileName As String
    ''' <summary>
    ''' _HasPendingChanges and _DelayTimer are only read or changed while holding _TimerLock.
    ''' </summary>
    Private _HasPendingChanges As Boolean
    Private _DelayTimer As Timer
    Private ReadOnly _TimerLock As Object = New Object()
    Private Const WRITE_DELAY_MILLISECONDS As Integer = 5000


    ''' <summary>
    ''' LoadFromFile deserializes through this constructor. FileName stays Nothing, so no delayed
    ''' write happens until a file name is assigned.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates a new RemotePreferences object that will automatically load values from and save to the specified file.
    ''' </summary>
    ''' <param name="fileName">The path and file name of the preference file.</param>
    Public Sub New(fileName As String)
        ' Field initializers have already run, so these checks only matter if the initializers
        ' change.
        If _PreferenceStrings Is Nothing Then
            _PreferenceStrings = New ConcurrentDictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
        End If
        If _PreferenceNumbers Is Nothing Then
            _PreferenceNumbers = New ConcurrentDictionary(Of String, Double)(StringComparer.InvariantCultureIgnoreCase)
        End If
        MyClass.FileName = fileName
    End Sub

    ''' <summary>
    ''' Gets the value of the specified preference. The value is returned from the in-memory cache, not read from the file.
    ''' </summary>
    ''' <param name="key">Preference name</param>
    ''' <param name="defaultValue">A value to return if the preference has no value. Default is Nothing</param>
    ''' <returns>BooleanResult object containing the value of the specified preference. A StringResult.IsSuccess boolean flag is used to indicate success or failure.</returns>
    Public Function GetPreferenceString(key As String, Optional defaultValue As String = Nothing) As StringResult
        Try
            ' An empty key returns the default together with a failure message. A key that is
            ' simply absent returns the default as a success.
            If String.IsNullOrEmpty(key) Then
                Return New StringResult(defaultValue, My.Resources.GeneralResources.KeyIsNullOrEmptyText)
            Else
                Dim returnValue As String = Nothing
                Return If(PreferenceStrings.TryGetValue(key, returnValue),
                        New StringResult(returnValue),
                        New StringResult(defaultValue))
            End If
        Catch ex As Exception
            Dim failMessage As String = ___BRDebug.ReportError("getting a RemotePreference", ex, True, False)
            Return New StringResult(Nothing, ex) With {.FailMessage = failMessage}
        End Try
    End Function

    ''' <summary>
    ''' Sets the value of the specified preference. The value is written to the in-memory cache immediately and scheduled to be written to file after 5 seconds has passed.
    ''' </summary>
    ''' <param name="key">Preference name</param>
    ''' <param name="value">Preference value</param>
    ''' <returns>BooleanResult object indicating whether the preference has been set. A BooleanResult.IsSuccess boolean flag is used to indicate success or failure.</returns>
    Public Function SetPreferenceString(key As String, value As String) As BooleanResult
        Try
            If String.IsNullOrEmpty(key) Then
                Return New BooleanResult() With {.FailMessage = My.Resources.GeneralResources.KeyIsNullOrEmptyText}
            Else
                ' Nothing is stored as an empty string, so a later get returns "" rather than the
                ' default.
                If value Is Nothing Then
                    value = String.Empty
                End If
                ' The update ignores the old value, so the last writer wins.
                PreferenceStrings.AddOrUpdate(key, value, Function(k, oldValue) value)
                MarkDirtyAndScheduleWrite()
                Return BooleanResult.TrueResult()
            End If
        Catch ex As Exception
            Dim failMessage As String = ___BRDebug.ReportError("setting a RemotePreference", ex, True, False)
            Return New BooleanResult(failMessage, ex)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the specified preference from the in-memory cache and schedules an update to the file.
    ''' </summary>
    ''' <param name="key">Preference name</param>
    ''' <returns>BooleanResult object indicating whether the preference has been deleted (or didn't exist in the first place). A BooleanResult.IsSuccess boolean flag is used to indicate success or failure.</returns>
    Public Function DeletePreferenceString(key As String) As BooleanResult
        Try
            If String.IsNullOrEmpty(key) Then
                Return New BooleanResult() With {.FailMessage = My.Resources.GeneralResources.KeyIsNullOrEmptyText}
            End If

            Dim removedValue As String = Nothing
            Dim result As Boolean = PreferenceStrings.TryRemove(key, removedValue)
            ' Only an actual removal schedules a write. For a missing key the result is built from
            ' False and nothing else changes.
            If result Then
                MarkDirtyAndScheduleWrite()
            End If
            Return New BooleanResult(result)
        Catch ex As Exception
            Dim failMessage As String = ___BRDebug.ReportError("deleting a RemotePreference", ex, True, False)
            Return New BooleanResult(failMessage, ex)
        End Try
    End Function

    ''' <summary>
    ''' Gets the value of the specified preference. The value is returned from the in-memory cache, not read from the file.
    ''' </summary>
    ''' <param name="key">Preference name</param>
    ''' <param name="defaultValue">A value to return if the preference has no value.</param>
    ''' <returns>DoubleResult object containing the value of the specified preference. A DoubleResult.IsSuccess boolean flag is used to indicate success or failure.</returns>
    Public Function GetPreferenceNumber(key As String, defaultValue As Double) As DoubleResult
        Try
            If String.IsNullOrEmpty(key) Then
                Return New DoubleResult(defaultValue, My.Resources.GeneralResources.KeyIsNullOrEmptyText)
            Else
                Dim returnValue As String = Nothing
                Return If(_PreferenceNumbers.TryGetValue(key, returnValue),
                    New DoubleResult(CDbl(returnValue)),
                    New DoubleResult(defaultValue))
            End If
        Catch ex As Exception
            Dim failMessage As String = ___BRDebug.ReportError("getting a RemotePreference", ex, True, False)
            ' On an exception the value is 0, not defaultValue.
            Return New DoubleResult(0, ex) With {.FailMessage = failMessage}
        End Try
    End Function

    ''' <summary>
    ''' Sets the value of the specified preference. The value is written to the in-memory cache immediately and scheduled to be written to file after 5 seconds has passed.
    ''' </summary>
    ''' <param name="key">Preference name</param>
    ''' <param name="value">Preference value</param>
    ''' <returns>BooleanResult object indicating whether the preference has been set. A BooleanResult.IsSuccess boolean flag is used to indicate success or failure.</returns>
    Public Function SetPreferenceNumber(key As String, value As Double) As BooleanResult
        Try
            If String.IsNullOrEmpty(key) Then
                Return New BooleanResult() With {.FailMessage = My.Resources.GeneralResources.KeyIsNullOrEmptyText}
            Else
                _PreferenceNumbers.AddOrUpdate(key, value, Function(k, oldValue) value)
                MarkDirtyAndScheduleWrite()
                Return BooleanResult.TrueResult()
            End If
        Catch ex As Exception
            Dim failMessage As String = ___BRDebug.ReportError("setting a RemotePreference", ex, True, False)
            Return New BooleanResult(failMessage, ex)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the specified preference from the in-memory cache and schedules an update to the file.
    ''' </summary>
    ''' <param name="key">Preference name</param>
    ''' <returns>BooleanResult object indicating whether the preference has been deleted (or didn't exist in the first place). A BooleanResult.IsSuccess boolean flag is used to indicate success or failure.</returns>
    Public Function DeletePreferenceNumber(key As String) As BooleanResult
        Try
            If String.IsNullOrEmpty(key) Then
                Return New BooleanResult() With {.FailMessage = My.Resources.GeneralResources.KeyIsNullOrEmptyText}
            End If

            Dim removedValue As String = Nothing
            Dim result As Boolean = _PreferenceNumbers.TryRemove(key, removedValue)
            If result Then
                MarkDirtyAndScheduleWrite()
            End If
            Return New BooleanResult(result)
        Catch ex As Exception
            Dim failMessage As String = ___BRDebug.ReportError("deleting a RemotePreference", ex, True, False)
            Return New BooleanResult(failMessage, ex)
        End Try
    End Function

    ''' <summary>
    ''' Clears all preference values from the collection.
    ''' </summary>
    ''' <returns>BooleanResult object indicating whether the the collection has been cleared. A BooleanResult.IsSuccess boolean flag is used to indicate success or failure.</returns>
    Public Function ClearAllPreferences() As BooleanResult
        Try
            ' The two clears are separate steps, so a concurrent reader can briefly see the
            ' strings gone while the numbers remain. A write is scheduled even if both were
            ' already empty.
            PreferenceStrings.Clear()
            PreferenceNumbers.Clear()
            MarkDirtyAndScheduleWrite()
            Return New BooleanResult(True)
        Catch ex As Exception
            ___BRDebug.ReportError("clearing RemotePreferences", ex, True, False)
            Return New BooleanResult(False)
        End Try
    End Function

    ''' <summary>
    ''' Every change restarts the 5-second wait, so a burst of changes gives a single write.
    ''' Example: changes at 0 s and 3 s give one write at about 8 s. The timer is created on the
    ''' first change, so an instance that never changes never starts one.
    ''' </summary>
    Private Sub MarkDirtyAndScheduleWrite()
        Try
            SyncLock _TimerLock
                _HasPendingChanges = True

                If _DelayTimer Is Nothing Then
                    _DelayTimer = New Timer(WRITE_DELAY_MILLISECONDS)
                    ' Fires once per scheduling and does not repeat.
                    _DelayTimer.AutoReset = False
                    AddHandler _DelayTimer.Elapsed, AddressOf OnDelayTimerElapsed
                End If

                _DelayTimer.Stop()
                _DelayTimer.Start()
            End SyncLock
        Catch ex As Exception
            ___BRDebug.ReportError("scheduling delayed write of RemotePreferences", ex, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. Changes reach the dictionaries outside the lock but then wait
    ''' here to set the flag. A change made during a save therefore marks the instance dirty again
    ''' and restarts the timer, so it is written next time. The flag is only cleared when the save's
    ''' result is true, so a failed write stays pending for the next timer run or Flush.
    ''' </summary>
    Private Sub OnDelayTimerElapsed(sender As Object, e As ElapsedEventArgs)
        Try
            SyncLock _TimerLock
                If _HasPendingChanges AndAlso Not String.IsNullOrWhiteSpace(FileName) AndAlso SaveToFile(FileName).Result Then
                    _HasPendingChanges = False
                End If
            End SyncLock
        Catch ex As Exception
            ___BRDebug.ReportError("performing delayed write of RemotePreferences", ex, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Immediately writes pending changes to the underlying file, if any.
    ''' </summary>
    ''' <returns>BooleanResult object indicating whether the the file has been written. A BooleanResult.IsSuccess boolean flag is used to indicate success or failure.</returns>
    Public Function Flush() As BooleanResult
        Try
            SyncLock _TimerLock
                ' Stopping first keeps the timer from firing a second, redundant write right after
                ' this one.
                If _DelayTimer IsNot Nothing Then _DelayTimer.Stop()
                ' With no file name this returns false even when nothing is pending, and any
                ' pending flag is kept.
                If String.IsNullOrWhiteSpace(FileName) Then Return New BooleanResult(False)

                If _HasPendingChanges Then
                    Dim result As BooleanResult = SaveToFile(FileName)
                    If IsSuccess(result) Then
                        _HasPendingChanges = False
                    End If
                    Return result
                Else
                    ' Nothing pending counts as success without touching the file.
                    Return BooleanResult.TrueResult()
                End If
            End SyncLock
        Catch ex As Exception
            ___BRDebug.ReportError("manually flushing RemotePreferences", ex, True, False)
            Return New BooleanResult(False)
        End Try
    End Function

    ''' <summary>
    ''' Loads preferences from a local file and creates a new RemotePreferences object that will automatically save to the same file.
    ''' </summary>
    ''' <param name="fileName">The path and file name of the preference file.</param>
    ''' <returns>ObjectResult object containing a RemotePreferences object. A ObjectResult.IsSuccess boolean flag is used to indicate success or failure.</returns>
    Public Shared Function LoadFromFile(fileName As String) As ObjectResult(Of RemotePreferences)
        Try
            Dim preferences As RemotePreferences

            'If no file name, create a new object.
            If String.IsNullOrWhiteSpace(fileName) OrElse Not File.Exists(fileName) Then
                preferences = New RemotePreferences(fileName)
            Else
                'Load JSON string from file
                Dim jsonString As String = File.ReadAllText(fileName)
                ' A file holding only whitespace is treated like a missing file.
                If String.IsNullOrWhiteSpace(jsonString) Then
                    preferences = New RemotePreferences(fileName)
                Else
                    'Deserialise JSON string into RemotePreferences object
                    preferences = JsonConvert.DeserializeObject(Of RemotePreferences)(jsonString)

                    'If something went wrong, create a new object
                    If preferences Is Nothing Then
                        preferences = New RemotePreferences(fileName)
                    Else
                        'Assign the file name property, as it's not stored
                        preferences.FileName = fileName
                    End If

                    'Ensure preference dictionaries aren't null
                    If preferences.PreferenceStrings Is Nothing Then preferences.PreferenceStrings =
                            New ConcurrentDictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)

                End If
            End If

            Return New ObjectResult(Of RemotePreferences)(preferences)
        Catch ex As Exception
            ___BRDebug.ReportError("loading Remote PreferenceStrings from file", ex, True, False)
            ' A read or parse failure returns the exception rather than an empty instance, so
            ' callers must handle it.
            Return New ObjectResult(Of RemotePreferences)(ex)
        End Try
    End Function

    ''' <summary>
    ''' Saves preferences to a local file.
    ''' </summary>
    ''' <param name="filePath">The path and file name of the preference file.</param>
    ''' <returns>BooleanResult object indicating whether the the file has been written. A BooleanResult.IsSuccess boolean flag is used to indicate success or failure.</returns>
    Public Function SaveToFile(filePath As String) As BooleanResult
        ' Writes the whole instance as indented JSON. FileName is excluded by JsonIgnore and
        ' private fields are not serialized, so the file holds only the two dictionaries. An
        ' existing file is overwritten.
        Try
            If String.IsNullOrWhiteSpace(filePath) Then
                Return New BooleanResult(False)
            End If

            ' A bare name such as "prefs.json" gives an empty directory, so no folder is created
            ' and the file goes in the current directory.
            Dim parentDirectory = Path.GetDirectoryName(filePath)

            If Not String.IsNullOrWhiteSpace(parentDirectory) Then
                If Not Directory.Exists(parentDirectory) Then
                    Directory.CreateDirectory(parentDirectory)
                End If
            End If

            'Serialise the RemotePreferences object into a JSON string
            Dim jsonString As String = JsonConvert.SerializeObject(Me, Formatting.Indented)

            'Save JSON string to file
            File.WriteAllText(filePath, jsonString)

            Return New BooleanResult(True)
        Catch ex As Exception
            ___BRDebug.ReportError("saving Remote PreferenceStrings to file", ex, True, False)
            Return New BooleanResult(False)
        End Try
    End Function
End Class
