Namespace ImporterGroups

    ''' <summary>
    ''' Options sent with an importer group when it is written through the remote service
    ''' (WriteImporterGroupWithParams).
    ''' </summary>
    Public Class WriteImporterGroupParams
    End Class

End Namespace
