Namespace Global.GaldeLio.Common6.Localisation

    ''' <summary>
    ''' Short captions that XAML binds by name: {Binding Source={x:Static easy:STR.Text_Select}}.
    ''' A caption the common strings hold is taken from them.
    ''' </summary>
    Public NotInheritable Class STR

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Text_PlayLine As String = "Play line"
        Public Shared ReadOnly Property Text_FollowingDevicesAreAvailable As String = "The following devices are available:"
        Public Shared ReadOnly Property Text_AvailableLinesAre As String = "Available lines are:"
        Public Shared ReadOnly Property Text_Select As String = "Select"

        Public Shared ReadOnly Property Text_Cancel As String
            Get
                Return CommonStrings.CancelCaption
            End Get
        End Property

    End Class

End Namespace
