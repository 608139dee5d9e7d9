' Write-permission endpoints that enable or disable capture for one news source, found by its
' Reference number. Both reject a reference of zero or less and an unknown reference, returning
' false with a message. If the source is already in the requested state, they return true without
' changing anything, so repeating a call is harmless. The only effect of either call is setting
' IsEnabled on the matching source.
Imports System.Web.Http
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources
Imports GaldeLio.MyriadMediaEngineCore6.Connections

Namespace Capture

    ''' <summary>
    '''     Responsible for starting off new capture sessions
    ''' </summary>
    Public Class NewsCaptureController
        Inherits ApiController


        <AuthorizeByApiKey(NeedsWritePermission:=True)>
        <Authorize>
        <HttpPost>
        Public Function StartSource(reference As Integer) As BooleanResult
            Debug.EnterMethod()
            ' References start at 1, so zero and negative values are rejected before the lookup.
            If reference <= 0 Then
                Debug.ExitMethod("Reference is invalid")
                Return New BooleanResult(False, "Reference is invalid")
            End If

            ' If several sources share a reference, only the first one found is started.
            Dim ns As NewsSource = (From s In My.Application.CaptureEngine.Sources Where s.Reference = reference).FirstOrDefault
            If ns Is Nothing Then
                Debug.ExitMethod("Source not found")
                Return New BooleanResult(False, "Source not found")
            End If

            ' Already enabled counts as success, so the caller sees the same result as for a real
            ' start.
            If ns.IsEnabled Then
                Debug.ExitMethod("Source is already running")
                Return BooleanResult.TrueResult
            End If

            ns.IsEnabled = True

            Debug.ExitMethod()
            Return BooleanResult.TrueResult
        End Function


        ''' <summary>
        '''     Stops capturing from the given news source
        ''' </summary>
        ''' <returns></returns>
        <AuthorizeByApiKey(NeedsWritePermission:=True)>
        <Authorize>
        <HttpPost>
        Public Function StopSource(reference As Integer) As BooleanResult
            Debug.EnterMethod()
            If reference <= 0 Then
                Debug.ExitMethod("Reference is invalid")
                Return New BooleanResult(False, "Reference is invalid")
            End If

            ' Same lookup as StartSource. With duplicate references, only the first match is
            ' stopped.
            Dim ns As NewsSource = (From s In My.Application.CaptureEngine.Sources Where s.Reference = reference).FirstOrDefault
            If ns Is Nothing Then
                Debug.ExitMethod("Source not found")
                Return New BooleanResult(False, "Source not found")
            End If

            ' Stopping a source that is already disabled reports success without doing anything.
            If ns.IsEnabled = False Then
                Debug.ExitMethod("Source is not running")
                Return BooleanResult.TrueResult
            End If

            ns.IsEnabled = False

            Debug.ExitMethod()
            Return BooleanResult.TrueResult
        End Function

    End Class
End Namespace
