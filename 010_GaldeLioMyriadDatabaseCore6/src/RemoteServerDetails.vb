Imports System.ComponentModel
Imports System.Net
Imports System.Runtime.Serialization

''' <summary>
''' Contains details of a remote database server.
''' </summary>
<DataObject()>
<Obsolete("This class is now deprecated, use RemoteDatabaseSettings instead")>
Public Class RemoteServerDetails
   Implements INotifyPropertyChanged

#Region " Notification Events "
   ''' <summary>Property Changed Event</summary>
   Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
   ''' <summary>Notifies that a property value has changed.</summary>
   ''' <param name="propName">The property name.</param>
   Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
   End Sub

#End Region

#Region " Public Properties "

   ''' <summary>The name of the data server.</summary>
   <DataMember(EmitDefaultValue:=False), DefaultValue("")>
   Public Property ServerAddress As String
      Get
         Return _ServerAddress
      End Get
      Set(value As String)
         If _ServerAddress IsNot Nothing AndAlso _ServerAddress.Equals(value) Then Exit Property

         ' A Nothing value compares as an empty string, so only non-empty values are stripped.
         If value > "" Then
            'Remove any http:// or https://.
            value = Replace(value, "http://", "", Compare:=CompareMethod.Text)
            value = Replace(value, "https://", "", Compare:=CompareMethod.Text)
         End If

         _ServerAddress = value
         NotifyPropertyChanged(NameOf(ServerAddress))


      End Set
   End Property
   Private _ServerAddress As String

   ''' <summary>The HTTP access port of the data server.</summary>
   <DataMember(EmitDefaultValue:=False), DefaultValue(443)>
   Public Property ServerPort As Short
      Get
         Return _ServerPort
      End Get
      Set(value As Short)
         If _ServerPort.Equals(value) Then Exit Property
         _ServerPort = value
         NotifyPropertyChanged(NameOf(ServerPort))
      End Set
   End Property
   ''' <summary>
   ''' Short limits the port to at most 32767. The 443 initialiser matches the DefaultValue
   ''' attribute.
   ''' </summary>
   Private _ServerPort As Short = 443

   ''' <summary>The username to authorise with.</summary>
   <DataMember(EmitDefaultValue:=False), DefaultValue("")>
   Public Property UserName() As String
   ''' <summary>The password assigned to this user.</summary>
   <DataMember(EmitDefaultValue:=False), DefaultValue("")>
   Public Property Password() As String

#End Region

   ''' <summary>
   ''' Blank constructor clears the credentials.
   ''' </summary>
   Public Sub New()
      ' When no credentials are set, NetworkCredential receives empty strings rather than Nothing.
      UserName = ""
      Password = ""
   End Sub

   ''' <summary>
   ''' Credential object to access the remote database.
   ''' </summary>
   Public Function GetCredentials() As NetworkCredential
      ' A new credential is built on each call from the current values.
      Return New NetworkCredential(UserName, Password)
   End Function

End Class
