Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Holds shared function that find an X.509 digital certificate from an X509Store
''' </summary>
Public Class RESX509Certificate

    ''' <summary>
    ''' Find an X.509 digital certificate from an X509Store by matching the Subject Distinguished
    ''' Name (DN) against the given subject, which in turn will search the local machine, if possible
    ''' </summary>
    ''' <param name="name">The X.509 certificate store to open. This can be one of the
    ''' predefined <see cref="StoreName">StoreName</see> values, that is, the name of a certificate
    ''' store named by your application or a newly created and named store.</param>
    ''' <param name="location">The <see cref="StoreLocation">StoreLocation</see> value that represents
    ''' the store location for the X.509 certificate store to open</param>
    ''' <param name="subject">The string to compare to the Subject Distinguished Name of each certificate</param>
    Public Shared Function FindBySubjectName(name As StoreName, location As StoreLocation, subject As String) As X509Certificate2
        ' The result stays Nothing when no certificate matches or when opening or reading the
        ' store fails. Errors are passed to AppendException and never thrown to the caller.
        FindBySubjectName = Nothing
        Try
            Using store As New X509Store(name, location)
                ' OpenExistingOnly makes Open fail rather than create a missing store, so a
                ' missing store ends in the Catch with a Nothing result.
                store.Open(OpenFlags.OpenExistingOnly)
                ' The loop runs from last to first, so when several certificates match, the one
                ' latest in the store's list is returned.
                For i As Integer = store.Certificates.Count - 1 To 0 Step -1
                    Dim cert As X509Certificate2 = store.Certificates(i)
                    ' This is an exact, case-sensitive match on the whole subject string. For
                    ' example, "server1" matches "CN=server1" but not "CN=server1, O=x".
                    If cert.Subject = $"CN={subject}" Then
                        Return cert
                    End If
                Next
            End Using
        Catch ex As Exception
            AppendException(ex)
        End Try
    End Function


    ''' <summary>
    ''' Find an X.509 digital certificate from an X509Store by matching the Friendly Name
    ''' against the given name, which in turn will search the local machine, if possible
    ''' </summary>
    ''' <param name="name">The X.509 certificate store to open. This can be one of the
    ''' predefined <see cref="StoreName">StoreName</see> values, that is, the name of a
    ''' certificate store named by your application or a newly created and named store.</param>
    ''' <param name="location">The <see cref="StoreLocation">StoreLocation</see> value that
    ''' represents the store location for the X.509 certificate store to open</param>
    ''' <param name="friendlyName">The string to compare to the Friendly Name of each certificate</param>
    Public Shared Function FindByFriendlyName(name As StoreName, location As StoreLocation, friendlyName As String) As X509Certificate2
        FindByFriendlyName = Nothing
        Try
            Using store As New X509Store(name, location)
                store.Open(OpenFlags.OpenExistingOnly)
                For i As Integer = store.Certificates.Count - 1 To 0 Step -1
                    Dim cert As X509Certificate2 = store.Certificates(i)
                    ' VB treats Nothing as equal to an empty string, so a Nothing or empty
                    ' friendlyName matches certificates that have no friendly name.
                    If cert.FriendlyName = friendlyName Then
                        Return cert
                    End If
                Next
            End Using
        Catch ex As Exception
            AppendException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Remove any certificate by its Friendly Name in the given store locations
    ''' </summary>
    ''' <param name="stores">A list of stores to look in and remove the certificates from</param>
    ''' <param name="friendlyName">The string to compare to the Friendly Name of each certificate</param>
    Public Shared Sub PurgePreviousByFriendlyName(stores As List(Of X509Store), friendlyName As String)
        Try
            For Each Store In stores
                ' Each store must already exist and is opened for writing. An exception in one
                ' store is logged and the stores after it are still processed.
                Try
                    Store.Open(OpenFlags.ReadWrite Or OpenFlags.OpenExistingOnly)
                    ' Iterating from the end keeps the lower indices pointing at the same
                    ' certificates after a removal.
                    For i As Integer = Store.Certificates.Count - 1 To 0 Step -1
                        Dim cert As X509Certificate2 = Store.Certificates(i)
                        ' As in FindByFriendlyName, a Nothing or empty friendlyName matches every
                        ' certificate without a friendly name and removes it.
                        If cert.FriendlyName = friendlyName Then
                            Store.Remove(cert)
                        End If
                    Next i
                Catch ex As Exception
                    AppendException(ex)
                End Try
            Next
        Catch ex As Exception
            AppendException(ex)
        Finally
            If stores IsNot Nothing Then
                For Each s In stores
                    s?.Dispose()
                Next
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Removes any certificate by its Subject Distinguished Name (DN) matching the given
    ''' subject in the given stores
    ''' </summary>
    ''' <param name="stores">A list of store to look in and remove the certificates from</param>
    ''' <param name="subject">The string to compare to the Subject Distinguished Name of each certificate</param>
    Public Shared Sub PurgePreviousBySubject(stores As List(Of X509Store), subject As String)
        Try
            For Each Store In stores
                ' This follows the same open, remove and dispose rules as
                ' PurgePreviousByFriendlyName.
                Try
                    Store.Open(OpenFlags.ReadWrite Or OpenFlags.OpenExistingOnly)
                    For i As Integer = Store.Certificates.Count - 1 To 0 Step -1
                        Dim cert As X509Certificate2 = Store.Certificates(i)
                        If cert.Subject = $"CN={subject}" Then
                            Store.Remove(cert)
                        End If
                    Next i
                Catch ex As Exception
                    AppendException(ex)
                End Try
            Next
        Catch ex As Exception
            AppendException(ex)
        Finally
            If stores IsNot Nothing Then
                For Each s In stores
                    s?.Dispose()
                Next
            End If
        End Try
    End Sub

End Class
