' Exposes the directory database to replication through the IReplicationPartner contract, with
' every member handing its work to DirectoryDatabase. Settings are read and written as a whole,
' and a successful write reloads them so the database's cached DirectorySettings matches what was
' stored. Element, contact and contact-write calls catch any exception and return it inside an
' ObjectResult or IntegerResult, so callers check the result rather than handle throws. The two
' settings methods have no such catch, so exceptions from them reach the caller.
Imports System.Threading

Imports GaldeLio.Common6

Imports GaldeLio.Directory6

Namespace Replication

    Partial Public Class MyriadDatabaseReplicationPartner
        Implements IReplicationPartner

        Public Async Function ReadDirectorySettingsAsync() As Tasks.Task(Of ObjectResult(Of DirectorySettings)) _
            Implements IReplicationPartner.ReadDirectorySettingsAsync

            Return Await Me.DirectoryDatabase.ReadSettingsFromDatabaseAsync()

        End Function

        Public Async Function WriteDirectorySettingsAsync(ByVal settings As DirectorySettings, ByVal params As Connections.RES.IDirectorySr.WriteDirectorySettingsParams) As Tasks.Task(Of BooleanResult) _
            Implements IReplicationPartner.WriteDirectorySettingsAsync

            ' When params is Nothing, or WriteAuthProviderSettings is True, the incoming auth
            ' settings are written as given. When it is False, the current auth settings are
            ' copied into the caller's settings object first, changing that object, so the write
            ' keeps the stored auth configuration.
            If params IsNot Nothing AndAlso params.WriteAuthProviderSettings = False Then
                settings.CopyAuthSettings(Me.DirectoryDatabase.DirectorySettings)
                Await Tasks.Task.CompletedTask
            End If

            Dim result As BooleanResult = Me.DirectoryDatabase.WriteSettings(settings)

            ' Reloading only after a successful write keeps the cached settings unchanged when the
            ' write fails.
            If CommonMethods.IsSuccess(result) Then

                Me.DirectoryDatabase.ReadSettings(True)
            End If

            Return result

        End Function

        Public Async Function ReadDirectoryElementsModifiedSinceAsync(ByVal elementType As DirectoryElementTypeEnum, ByVal modifiedSinceUtc As DateTime?) As Tasks.Task(Of ObjectResult(Of List(Of DirectoryElementModifiedSinceResult))) _
            Implements IReplicationPartner.ReadDirectoryElementsModifiedSinceAsync

            Dim result As ObjectResult(Of List(Of DirectoryElementModifiedSinceResult))

            Try

                result = Await Me.DirectoryDatabase.ReadElementsModifiedSinceAsync(elementType, modifiedSinceUtc)

            Catch ex As Exception

                ' A failed read becomes an error result instead of an exception, matching the
                ' contact methods below.
                result = New ObjectResult(Of List(Of DirectoryElementModifiedSinceResult))(ex)

            End Try

            Return result

        End Function

        ''' <summary>
        ''' Read contacts.
        ''' </summary>
        Public Async Function ReadContactInfosAsync(ByVal params As DirectoryDatabase.ReadContactsParams) As Tasks.Task(Of ObjectResult(Of List(Of FilteredContact))) _
            Implements IReplicationPartner.ReadContactInfosAsync

            Dim result As ObjectResult(Of List(Of FilteredContact))
            Try
                ' Only IncludeDeleted is carried over from params into the filter. A Nothing
                ' params throws here, and the catch below turns that into an error result.
                Dim filterParams As New FilterContactsParams With {
                    .IncludeDeleted = params.IncludeDeleted
                }
                Dim contacts As List(Of FilteredContact) = Await Me.DirectoryDatabase.ReadFilteredContactsAsync(filterParams, True)
                result = New ObjectResult(Of List(Of FilteredContact))(contacts)
            Catch ex As Exception
                result = New ObjectResult(Of List(Of FilteredContact))(ex)
            End Try

            Return result

        End Function

        Public Async Function ReadContactAsync(ByVal contactReference As Integer) As Tasks.Task(Of ObjectResult(Of Contact)) _
            Implements IReplicationPartner.ReadContactAsync

            Try

                Dim contact As Contact = Await Me.DirectoryDatabase.ReadContactAsync(contactReference, True)
                Return New ObjectResult(Of Contact)(contact)

            Catch ex As Exception

                Return New ObjectResult(Of Contact)(ex)

            End Try

        End Function

        Public Async Function ReadContactByGuidAsync(ByVal contactGuid As Guid) As Tasks.Task(Of ObjectResult(Of Contact)) _
            Implements IReplicationPartner.ReadContactByGuidAsync

            Try

                Dim contact As Contact = Await Me.DirectoryDatabase.ReadContactAsync(contactGuid, True)
                Return New ObjectResult(Of Contact)(contact)

            Catch ex As Exception

                Return New ObjectResult(Of Contact)(ex)

            End Try

        End Function

        Public Async Function WriteContactAsync(ByVal contact As Contact, ByVal params As DirectoryDatabase.WriteParams) As Tasks.Task(Of IntegerResult) _
            Implements IReplicationPartner.WriteContactAsync


            Try

                Dim result As BooleanResult = Await Me.DirectoryDatabase.WriteContactAsync(contact, params)

                ' On success the result carries contact.Reference, read from the object after the
                ' write. On failure, the BooleanResult is passed into the IntegerResult
                ' constructor.
                If CommonMethods.IsSuccess(result) Then
                    Return New IntegerResult(contact.Reference)
                Else
                    Return New IntegerResult(result)
                End If

            Catch ex As Exception

                Return New IntegerResult(ex)

            End Try

        End Function

    End Class

End Namespace
