' Base for every output's settings. It holds the shared identity, text and credential fields,
' raises change notifications and offers a validation hook that outputs override. Derived classes
' call NotifyPropertyChanged from their setters and set OutputType in their constructors.
' OutputTypeReference never reads as blank, because both its getter and setter fall back to a
' default built from the runtime type, which subclasses can replace.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace OCP.Outputs
    ''' <summary>
    ''' KnownType lists the seven derived settings classes, so a DataContractSerializer can read and
    ''' write them where a member is declared as this base type. A new subclass must be added here
    ''' to round-trip.
    ''' </summary>
    <KnownType(GetType(GaldeLioOutputSettings))>
    <KnownType(GetType(DABOutputSettings))>
    <KnownType(GetType(FileFtpOutputSettings))>
    <KnownType(GetType(HttpOutputSettings))>
    <KnownType(GetType(IpSerialOutputSettings))>
    <KnownType(GetType(DABifyOutputSettings))>
    <KnownType(GetType(ArqivaDABOutputSettings))>
    Public Class OcpOutputSettingsBase
        Implements INotifyPropertyChanged

        Public Sub New()

        End Sub


        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend lets subclasses and this assembly raise notifications; raising the
        ''' event with no subscribers does nothing.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Empty by default, so a type without an override always passes validation. Overrides
        ''' report problems by throwing.
        ''' </summary>
        Public Overridable Sub ValidateSettings()

        End Sub

        ''' <summary>
        ''' DBReference and BaseOutputType are plain auto-properties and raise no change
        ''' notification.
        ''' </summary>
        Public Property DBReference As Integer

        Public Property BaseOutputType As OutputTypeEnum = OutputTypeEnum.None

        Protected Overridable Function GetDefaultOutputTypeReference() As String
            ' Removes every occurrence of OutputSettings from the runtime type name; for example,
            ' DABOutputSettings gives DAB.
            Return Me.GetType().Name.Replace("OutputSettings", "")
        End Function

        Private _OutputTypeReference As String = GetDefaultOutputTypeReference() 'Can be standard enum name, but can also be any .ini file in the OutputTypes directory

        Public Property OutputTypeReference As String
            Get
                ' A blank stored value, including one left by a serializer, is replaced on read,
                ' so callers always see a reference.
                If String.IsNullOrWhiteSpace(_OutputTypeReference) Then _OutputTypeReference = GetDefaultOutputTypeReference()
                Return _OutputTypeReference
            End Get
            Set(value As String)
                ' Blank input is mapped to the default before the comparison, so clearing the
                ' property resets it instead of storing empty text.
                If String.IsNullOrWhiteSpace(value) Then value = GetDefaultOutputTypeReference()
                If _OutputTypeReference Is Nothing OrElse Not _OutputTypeReference.Equals(value) Then
                    _OutputTypeReference = value
                    NotifyPropertyChanged("OutputTypeReference")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only derived classes can set this. No notification is raised, because each class fixes
        ''' its type at construction.
        ''' </summary>
        Public Property OutputType As OutputTypeEnum
            Get
                Return _OutputType
            End Get
            Protected Set(value As OutputTypeEnum)
                _OutputType = value
            End Set
        End Property
        Private _OutputType As OutputTypeEnum

        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(value As String)
                If _Name Is Nothing OrElse Not _Name.Equals(value) Then
                    _Name = value
                    NotifyPropertyChanged("Name")
                End If
            End Set
        End Property
        Private _Name As String

        Public Property AppendText As String
            Get
                Return _AppendText
            End Get
            Set(value As String)
                If _AppendText Is Nothing OrElse Not _AppendText.Equals(value) Then
                    _AppendText = value
                    NotifyPropertyChanged("AppendText")
                End If
            End Set
        End Property
        Private _AppendText As String

        Public Property RequireCredentials As Boolean
            Get
                Return _RequireCredentials
            End Get
            Set(value As Boolean)
                If Not _RequireCredentials.Equals(value) Then
                    _RequireCredentials = value
                    NotifyPropertyChanged("RequireCredentials")
                End If
            End Set
        End Property
        Private _RequireCredentials As Boolean

        Public Property Username As String
            Get
                Return _Username
            End Get
            Set(value As String)
                If _Username Is Nothing OrElse Not _Username.Equals(value) Then
                    _Username = value
                    NotifyPropertyChanged("Username")
                End If
            End Set
        End Property
        Private _Username As String

        Public Property Password As String
            Get
                Return _Password
            End Get
            Set(value As String)
                If _Password Is Nothing OrElse Not _Password.Equals(value) Then
                    _Password = value
                    NotifyPropertyChanged("Password")
                End If
            End Set
        End Property
        Private _Password As String

        Public Property SimpleTextFormat As String
            Get
                Return _SimpleTextFormat
            End Get
            Set(value As String)
                If _SimpleTextFormat Is Nothing OrElse Not _SimpleTextFormat.Equals(value) Then
                    _SimpleTextFormat = value
                    NotifyPropertyChanged("SimpleTextFormat")
                End If
            End Set
        End Property
        Private _SimpleTextFormat As String


        Public Property UpdateWhenEmpty As Boolean
            Get
                Return _UpdateWhenEmpty
            End Get
            Set(value As Boolean)
                If Not _UpdateWhenEmpty.Equals(value) Then
                    _UpdateWhenEmpty = value
                    NotifyPropertyChanged("UpdateWhenEmpty")
                End If
            End Set
        End Property
        Private _UpdateWhenEmpty As Boolean

        Public Property UpdateOnlyOnChange As Boolean
            Get
                Return _UpdateOnlyOnChange
            End Get
            Set(value As Boolean)
                If Not _UpdateOnlyOnChange.Equals(value) Then
                    _UpdateOnlyOnChange = value
                    NotifyPropertyChanged("UpdateOnlyOnChange")
                End If
            End Set
        End Property
        Private _UpdateOnlyOnChange As Boolean

        Public Property SEImportedFrom As String
            Get
                Return _SEImportedFrom
            End Get
            Set(value As String)
                If _SEImportedFrom Is Nothing OrElse Not _SEImportedFrom.Equals(value) Then
                    _SEImportedFrom = value
                    NotifyPropertyChanged("SEImportedFrom")
                End If
            End Set
        End Property
        Private _SEImportedFrom As String
    End Class
End Namespace
