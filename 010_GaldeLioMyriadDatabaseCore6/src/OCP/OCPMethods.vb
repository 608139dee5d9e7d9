Imports Newtonsoft.Json

Namespace OCP

Module OCPMethods


#Region " --- TryParseJson --- "
    ''' <summary>
    ''' Tries to parse the Json and returns true if successfully parsed,
    ''' otherwise returns false.
    ''' </summary>
    Public Function TryParseJson(Of T)(ByVal obj As String, ByRef result As T) As Boolean
        Dim success As Boolean = True
        Dim settings As New JsonSerializerSettings
        ' Handling each error lets parsing continue, so a failed result may still be partly
        ' filled.
        settings.Error = Sub(sender, args)
                             success = False
                             args.ErrorContext.Handled = True
                         End Sub
        ' Unknown JSON properties also count as failure.
        settings.MissingMemberHandling = MissingMemberHandling.Error
        result = JsonConvert.DeserializeObject(Of T)(obj, settings)
        Return success
    End Function
#End Region


End Module

End Namespace
