Imports GaldeLio.MyriadDatabaseCore6

Namespace Hardware

    ''' <summary>
    ''' Base for status assignments that expose an integer DisplayValue derived from their state.
    ''' </summary>
    Public MustInherit Class LineAssignmentStatusBase
        Inherits LineAssignmentBase

#Region "Properties"

        ''' <summary>
        ''' Gets the display value depending on Yes/No type statuses.  Derived classes will return
        ''' the appropriate display value, it may be the inverse of the status.
        ''' </summary>
        ''' <returns>An integer containing the display value.</returns>
        Public MustOverride ReadOnly Property DisplayValue() As Integer

#End Region

    End Class

End Namespace
