Imports System.ComponentModel

<System.Runtime.Serialization.DataContract>
Public Class NewMediaSettings
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Default False. With EmitDefaultValue off, False is not written, so a saved False and a
    ''' missing member both load as False.
    ''' </summary>
    Private _RecordMediaLocally As Boolean
    Public Sub New()

    End Sub

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Notifies any binding controls linked to a property
    ''' </summary>
    ''' <param name="propName">the property name to notify subscribed to controls</param>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' <para> True when all or part recording or segment record (if other mode); otherwise False (audio file mode)</para>
    ''' </summary>
    <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property RecordMediaLocally() As Boolean
        Get
            Return Me._RecordMediaLocally
        End Get
        Set(ByVal value As Boolean)
            ' This setter raises no PropertyChanged, so a bound screen does not refresh when the
            ' value is set in code.
            Me._RecordMediaLocally = value
        End Set
    End Property
End Class
