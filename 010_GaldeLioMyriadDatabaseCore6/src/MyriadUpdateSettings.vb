Imports GaldeLio.Common6.Updates
Imports System.ComponentModel

Public Class MyriadUpdateSettings
   Implements INotifyPropertyChanged

#Region " Notification Events "
   ''' <summary>Property Changed Event</summary>
   Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
   ''' <summary>Notifies that a property value has changed.</summary>
   ''' <param name="propName">The property name.</param>
   Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
   End Sub

#End Region

#Region " Public Properties "
   ''' <summary>
   ''' The settings object for the updates settings.
   ''' </summary>
   Public Property Settings() As UpdatesSettings
      Get
         ' Settings is never returned as Nothing. If it was set to Nothing, a fresh
         ' UpdatesSettings is created here without raising PropertyChanged.
         If _Settings Is Nothing Then
            _Settings = New UpdatesSettings
         End If
         Return _Settings
      End Get
      Set(value As UpdatesSettings)
         ' A value that compares equal to the current one by Equals is ignored and raises no
         ' event.
         If _Settings IsNot Nothing AndAlso _Settings.Equals(value) Then Exit Property
         _Settings = value
         NotifyPropertyChanged(NameOf(Settings))
      End Set
   End Property
   Private _Settings As New UpdatesSettings

   ''' <summary>
   ''' Flag to denote the state of the database settings returned from the db settings object.
   ''' </summary>
   ''' <remarks>Do not write to this property</remarks>
   Public Property IsSettingsConfigured As Boolean
      Get
         Return _IsSettingsConfigured
      End Get
      Set(value As Boolean)
         ' Only a real change raises PropertyChanged, so setting the same flag repeatedly stays
         ' quiet.
         If _IsSettingsConfigured.Equals(value) Then Exit Property
         _IsSettingsConfigured = value
         NotifyPropertyChanged(NameOf(IsSettingsConfigured))
      End Set
   End Property
   Private _IsSettingsConfigured As Boolean

#End Region

End Class
