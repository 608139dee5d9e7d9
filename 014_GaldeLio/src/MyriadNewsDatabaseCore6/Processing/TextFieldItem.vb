' Wraps a TextField together with a TextFieldMemberEnum type as a bindable item. It raises
' PropertyChanged when either value is replaced, and also when the wrapped field reports a change
' of its own. ToXElement writes "type" and "field" child elements, and ReadFromXElement rebuilds
' an item from that same layout.
Imports System.ComponentModel
Imports System.Xml.Linq

Namespace MyriadNewsDatabaseCore6.Processing

    Public Class TextFieldItem
        Implements INotifyPropertyChanged

#Region " INotifyPropertyChanged Implementation "

        Public Shadows Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend lets subclasses and code in the same assembly raise the event without
        ''' repeating the RaiseEvent call.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#End Region

        Public Sub New(type As TextFieldMemberEnum, field As TextField)
            Me.Type = type
            Me.Field = field
        End Sub

        Private _Type As TextFieldMemberEnum
        ''' <summary> The Type of field </summary>
        Public Property Type As TextFieldMemberEnum
            Get
                Return Me._Type
            End Get
            Set(ByVal value As TextFieldMemberEnum)
                ' The event is raised only when the value actually differs, so assigning the
                ' current type again stays silent.
                If Not Me._Type.Equals(value) Then
                    Me._Type = value
                    NotifyPropertyChanged("Type")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Because the field is declared WithEvents, assigning a new TextField moves the Handles
        ''' subscription to it, and the previous field's events stop reaching this item.
        ''' </summary>
        Private WithEvents _Field As TextField
        ''' <summary> The Field </summary>
        Public Property Field As TextField
            Get
                Return Me._Field
            End Get
            Set(ByVal value As TextField)
                ' The Nothing test comes first because Equals cannot be called on an empty field.
                If Me._Field Is Nothing OrElse Not Me._Field.Equals(value) Then
                    Me._Field = value
                    NotifyPropertyChanged("Field")
                End If
            End Set
        End Property

        ''' <summary> Returns this instance formatted as an XElement with the specified name </summary>
        Public Function ToXElement(name As String) As XElement
            Dim el As New XElement(XName.Get(name))
            el.Add(XmlFn.ToXElement(Me.Type, "type"))
            ' The child names "type" and "field" must match the names ReadFromXElement looks up.
            el.Add(Me.Field.ToXElement("field"))
            Return el
        End Function

        '''<summary> Populates and returns a new TextFieldItem initialized from the specified element. </summary>
        Public Shared Function ReadFromXElement(el As XElement) As TextFieldItem
            Dim TextFieldItem As TextFieldItem = Nothing
            ' A Nothing element yields a Nothing item rather than an empty one.
            If el IsNot Nothing Then
                ' Remove1 is passed as the default type for the read.
                Dim type As TextFieldMemberEnum = XmlFn.ReadSettingFromXml(Of TextFieldMemberEnum)(el, "type", TextFieldMemberEnum.Remove1)
                Dim Field As New TextField
                Field.ReadFromXElement(el.Element("field"))
                TextFieldItem = New TextFieldItem(type, Field)
            End If

            Return TextFieldItem
        End Function

        Private Sub _Field_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Field.PropertyChanged
            ' A Nothing property name tells listeners that any property may have changed, since an
            ' inner field change maps to no single property here.
            NotifyPropertyChanged(Nothing)
        End Sub

    End Class

End Namespace
