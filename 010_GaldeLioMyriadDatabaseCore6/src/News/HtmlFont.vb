' Describes a font (face, size, colour, bold, italic and underline) as an observable object and
' round-trips it through JSON with Newtonsoft.Json. Setters raise PropertyChanged only on a real
' change. The six-argument constructor sets each property through those setters. ToJson and
' FromJson swallow serializer exceptions instead of passing them on.
Imports System.ComponentModel
Imports System.Windows.Media
Imports Newtonsoft.Json

Namespace News
<DebuggerDisplay("{Name}, Size {Size}")>
Public Class HtmlFont
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    Private _IsBold As Boolean
    Public Property IsBold As Boolean
        Get
            Return _IsBold
        End Get

        Set(value As Boolean)
            If Not _IsBold.Equals(value) Then
                _IsBold = value
                NotifyPropertyChanged("IsBold")
            End If
        End Set
    End Property

    Private _IsItalic As Boolean
    Public Property IsItalic As Boolean
        Get
            Return _IsItalic
        End Get

        Set(value As Boolean)
            If Not _IsItalic.Equals(value) Then
                _IsItalic = value
                NotifyPropertyChanged("IsItalic")
            End If
        End Set
    End Property

    Private _IsUnderline As Boolean
    Public Property IsUnderline As Boolean
        Get
            Return _IsUnderline
        End Get

        Set(value As Boolean)
            If Not _IsUnderline.Equals(value) Then
                _IsUnderline = value
                NotifyPropertyChanged("IsUnderline")
            End If
        End Set
    End Property

    Private _Name As String = "Tahoma"
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            ' Ordinal string comparison; while _Name is Nothing any assignment stores and raises.
            If _Name Is Nothing OrElse Not _Name.Equals(value) Then
                _Name = value
                NotifyPropertyChanged("Name")
            End If
        End Set
    End Property

    Private _Size As Integer = 12
    Public Property Size As Integer
        Get
            Return _Size
        End Get

        Set(value As Integer)
            If Not _Size.Equals(value) Then
                _Size = value
                NotifyPropertyChanged("Size")
            End If
        End Set
    End Property

    Private _Color As Color
    Public Property Color As Color
        Get
            Return _Color
        End Get

        Set(value As Color)
            If Not _Color.Equals(value) Then
                _Color = value
                NotifyPropertyChanged("Color")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Leaves Name as Tahoma and Size as 12, with Color at its default and all style flags False;
    ''' Newtonsoft.Json can use this parameterless constructor when deserializing.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigns through the properties rather than the fields, so the same change checks and events
    ''' apply as for later edits.
    ''' </summary>
    Public Sub New(face As String, colour As Color, bold As Boolean, italic As Boolean, underline As Boolean, size As Integer)
        Me.Name = face
        Me.Color = colour
        Me.IsBold = bold
        Me.IsItalic = italic
        Me.IsUnderline = underline
        Me.Size = size
    End Sub

    ''' <summary>
    ''' Returns an empty string if serialization throws, and the exception is discarded.
    ''' </summary>
    Public Function ToJson() As String
        Dim ret As String = ""
        Try
            ret = JsonConvert.SerializeObject(Me)
        Catch ex As Exception

        End Try
        Return ret
    End Function

    ''' <summary>
    ''' If deserialization throws, the default font created first is returned instead; JSON text
    ''' null deserializes to Nothing, which is returned as it is.
    ''' </summary>
    Public Shared Function FromJson(json As String) As HtmlFont
        Dim ret As HtmlFont = New HtmlFont
        Try
            ret = JsonConvert.DeserializeObject(Of HtmlFont)(json)
        Catch ex As Exception

        End Try
        Return ret
    End Function


End Class
End Namespace
