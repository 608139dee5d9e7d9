Namespace News.SendTo
    ''' <summary>
    ''' Base for one publishing target's settings. Every property has a default, so a new instance
    ''' is usable before any configuration is read.
    ''' </summary>
    Public MustInherit Class SendToSettingsBase

        Public Property Name As String = ""

        Public Property DisplayName As String = ""

        Public Property TitleField As String = "WebTitle"

        Public Property AbstractField As String = "WebSubTitle"

        Public Property BodyField As String = "WebBody"

        ''' <summary>
        ''' value indicating if the CMS has an independent start-date field
        ''' </summary>
        Public Property HasStartDate As Boolean = True

        ''' <summary>
        ''' value indicating if the CMS has an independent end-date field
        ''' </summary>
        Public Property HasEndDate As Boolean = True

        ''' <summary>
        ''' value indicating if the CMS has an independent authors-field
        ''' </summary>
        Public Property HasAuthors As Boolean

        ''' <summary>
        ''' The warning threshold to show modal warning dialogs 
        ''' before pushing stories with short lifespan to the CMS
        ''' </summary>
        Public Property LifeSpanWarning As TimeSpan = TimeSpan.FromMinutes(60)

        ''' <summary>
        ''' The default field settings to apply when enabling a story for publication
        ''' </summary>
        Public Property DefaultValues As SendToDefaultValues
            Get
                ' Reads never return Nothing. If Nothing was assigned, a fresh default set is
                ' created here on the next read.
                If _DefaultValues Is Nothing Then _DefaultValues = New SendToDefaultValues
                Return _DefaultValues
            End Get
            Set(value As SendToDefaultValues)
                ' The field is replaced only when the new value differs by Equals. Assigning
                ' Nothing over an existing value is allowed, and the getter then rebuilds the
                ' defaults.
                If _DefaultValues Is Nothing OrElse Not _DefaultValues.Equals(value) Then
                    _DefaultValues = value
                End If
            End Set
        End Property
        Private _DefaultValues As New SendToDefaultValues

    End Class
End Namespace
