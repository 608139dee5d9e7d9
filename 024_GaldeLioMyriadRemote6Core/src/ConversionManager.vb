' Keeps a process-wide registry of conversion progress records, one for each combination of media
' id, file part and format. Callers build a key with GetConversionKey, create or fetch the record
' with GetOrAdd, update it with SetItemStatus and drop it with Remove. Reads return copies taken
' under the same lock.
Imports GaldeLio.MyriadCore6

Public Class ConversionManager

    ''' <summary>
    ''' This dictionary is also the lock object for every member.
    ''' </summary>
    Private Shared _Items As New Dictionary(Of String, ConversionProgress)

    Public Shared Function GetConversionKey(mediaId As Integer, part As FilePartFlags, format As TransferFormatEnum) As String
        ' Enums are written as their numbers, so a different part or format for the same media id
        ' gives a separate key.
        Return $"{ModGeneral.ToInvariantString(mediaId)}|{CInt(part)}|{CInt(format)}"
    End Function

    Public Shared ReadOnly Property Items As IReadOnlyDictionary(Of String, ConversionProgress)
        Get
            SyncLock _Items
                ' Only the dictionary is copied; its values are still the live records that
                ' SetItemStatus changes.
                Return New Dictionary(Of String, ConversionProgress)(_Items)
            End SyncLock
        End Get
    End Property

    Public Shared Function GetOrAdd(key As String) As ConversionProgress
        SyncLock _Items
            ' The check and the add happen under one lock, so concurrent calls for the same key
            ' share one record.
            If _Items.ContainsKey(key) Then
                Return _Items.Item(key)
            Else
                Dim newItem As New ConversionProgress
                _Items.Add(key, newItem)
                Return newItem
            End If
        End SyncLock
    End Function

    Public Shared Sub Remove(key As String)
        SyncLock _Items
            If _Items.ContainsKey(key) Then
                _Items.Remove(key)
            End If
        End SyncLock
    End Sub

    Public Shared Function GetStatusFromGuid(guid As Guid) As ConversionProgress
        Dim item As ConversionProgress = Nothing
        SyncLock _Items
            ' SingleOrDefault throws if two records hold the same GUID.
            Dim dirtyItem = _Items.Values.SingleOrDefault(Function(t) t.GUID.ToString.Equals(guid.ToString))
            If dirtyItem IsNot Nothing Then
                ' Copying under the lock gives the caller a consistent Progress, Status and GUID
                ' that later updates won't change.
                item = New ConversionProgress
                item.Progress = dirtyItem.Progress
                item.Status = dirtyItem.Status
                item.GUID = dirtyItem.GUID
            End If
        End SyncLock
        Return item
    End Function

    Public Shared Function GetStatusFromKey(key As String) As ConversionProgress
        Dim item As ConversionProgress = Nothing
        SyncLock _Items
            Dim dirtyItem As ConversionProgress = Nothing
            If _Items.TryGetValue(key, dirtyItem) = True Then
                item = New ConversionProgress
                item.Progress = dirtyItem.Progress
                item.Status = dirtyItem.Status
                item.GUID = dirtyItem.GUID
            End If
        End SyncLock
        Return item
    End Function

    Public Shared Sub SetItemStatus(key As String, progress As Integer, status As ConversionStatusEnum)
        SyncLock _Items
            Dim dirtyItem As ConversionProgress = Nothing
            ' An unknown key is ignored, and no record is created.
            If _Items.TryGetValue(key, dirtyItem) = True Then
                dirtyItem.Progress = progress
                dirtyItem.Status = status
            End If
        End SyncLock
    End Sub
End Class
