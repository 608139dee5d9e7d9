' Holds a list of SimpleItemAttribute values used as scheduling restrictions. The list is
' serialized under "ItFoAttrs" by both the data contract and Json.NET and omitted when null;
' Json.NET's IgnoreAndPopulate also fills the property with its default when it is missing on
' read. HasSettings tells MediaItemScheduling whether these restrictions count against its
' defaults.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

<DataContract>
Public Class MediaItemSchedulingRestrictions
    Implements INotifyPropertyChanged

#Region "Properties"

    Private _ItemFollowedByAttributes As List(Of SimpleItemAttribute)

    <DataMember(EmitDefaultValue:=False, Name:="ItFoAttrs")>
    <JsonProperty(PropertyName:="ItFoAttrs", DefaultValueHandling:=(DefaultValueHandling.IgnoreAndPopulate))>
    Public Property ItemFollowedByAttributes() As List(Of SimpleItemAttribute)
        Get
            Return _ItemFollowedByAttributes
        End Get
        Set(value As List(Of SimpleItemAttribute))
            ' List.Equals compares references, so adding to the same list in place raises no
            ' notification; only assigning a different list does.
            If _ItemFollowedByAttributes Is Nothing OrElse Not _ItemFollowedByAttributes.Equals(value) Then
                _ItemFollowedByAttributes = value
                NotifyPropertyChanged("ItemFollowedByAttributes")
            End If
        End Set
    End Property

#End Region

#Region "HasSettings"
    ''' <summary>
    '''   Will check to see if there are any settings set on the class
    ''' </summary>
    Public Function HasSettings() As Boolean
        ' A present but empty list counts as no settings, the same as Nothing.
        Return Me.ItemFollowedByAttributes IsNot Nothing AndAlso Me.ItemFollowedByAttributes.Count > 0
    End Function

#End Region

#Region "INotifyPropertyChanged Members"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

End Class
