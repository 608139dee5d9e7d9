' Holds credential metadata as a data object that reports changes. Each setter stores the value
' and raises PropertyChanged only when the new value differs from the current one, so assigning
' the same value raises no event. A new instance gets a fresh Guid and the current UTC time as its
' last-modified stamp. ItemStatus is serialized by Newtonsoft.Json as enum names rather than
' numbers.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

Namespace Credentials

    Public Class CredentialInfo
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend so that subclasses, such as the credential types that pack values into
        ''' a secret, can raise the event for their own properties.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private _Reference As Integer
        Public Property Reference As Integer
            Get
                Return _Reference
            End Get
            Set(value As Integer)
                If _Reference <> value Then
                    _Reference = value
                    NotifyPropertyChanged("Reference")
                End If
            End Set
        End Property

        ''' <summary>
        ''' May be Nothing if this is not (currently) attached to any station.
        ''' </summary>
        Private _StationId As Integer?
        Public Property StationId As Integer?
            Get
                Return _StationId
            End Get
            Set(value As Integer?)
                ' Nullable.Equals treats two Nothing values as equal and Nothing versus a number
                ' as different, so attaching or detaching a station raises the event.
                If Not Nullable.Equals(_StationId, value) Then
                    _StationId = value
                    NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property

        Private _CredentialType As CredentialTypeEnum
        Public Property CredentialType As CredentialTypeEnum
            Get
                Return _CredentialType
            End Get
            Set(value As CredentialTypeEnum)
                If _CredentialType <> value Then
                    _CredentialType = value
                    NotifyPropertyChanged("CredentialType")
                End If
            End Set
        End Property

        Private _CredentialTypeReference As String
        Public Property CredentialTypeReference As String
            Get
                Return _CredentialTypeReference
            End Get
            Set(value As String)
                ' The VB string <> operator treats Nothing and "" as equal, so switching between
                ' them raises no event.
                If _CredentialTypeReference <> value Then
                    _CredentialTypeReference = value
                    NotifyPropertyChanged("CredentialTypeReference")
                End If
            End Set
        End Property

        Private _DisplaySummary As String
        Public Property DisplaySummary As String
            Get
                Return _DisplaySummary
            End Get
            Set(value As String)
                If _DisplaySummary <> value Then
                    _DisplaySummary = value
                    NotifyPropertyChanged("DisplaySummary")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Every instance starts with its own new Guid, which stays until a caller or deserializer
        ''' assigns another.
        ''' </summary>
        Private _Guid As Guid = Guid.NewGuid
        Public Property Guid As Guid
            Get
                Return _Guid
            End Get
            Set(value As Guid)
                If Not _Guid.Equals(value) Then
                    _Guid = value
                    NotifyPropertyChanged("Guid")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set once at construction and not updated when other properties change.
        ''' </summary>
        Private _LastModifiedDateTimeUtc As DateTime = DateTime.UtcNow
        Public Property LastModifiedDateTimeUtc As DateTime
            Get
                Return _LastModifiedDateTimeUtc
            End Get
            Set(value As DateTime)
                If Not _LastModifiedDateTimeUtc.Equals(value) Then
                    _LastModifiedDateTimeUtc = value
                    NotifyPropertyChanged("LastModifiedDateTimeUtc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Zero means that no status flags are set.
        ''' </summary>
        Private _ItemStatus As ItemStatusFlags = 0
        ''' <summary>
        ''' Values are written as names, and a combination of flags is written as a comma-separated
        ''' list of names.
        ''' </summary>
        <JsonConverter(GetType(Converters.StringEnumConverter))>
        Public Property ItemStatus As ItemStatusFlags
            Get
                Return _ItemStatus
            End Get
            Set(value As ItemStatusFlags)
                If Not _ItemStatus.Equals(value) Then
                    _ItemStatus = value
                    NotifyPropertyChanged("ItemStatus")
                End If
            End Set
        End Property

    End Class

End Namespace
