' Represents a bulletin as a news item. Both constructors set ItemType to Bulletin. The copy
' constructor passes the source item to the base copy and takes IsLocked only from another
' BulletinInfo. IsLocked is the only data member declared here, and because the default is not
' emitted, an unlocked bulletin leaves the field out when serialized.
Imports System.Runtime.Serialization

Namespace News.Bulletins

    ''' <summary>
    ''' A single bulletin definition
    ''' </summary>
    <DataContract>
    Public Class BulletinInfo
        Inherits NewsItemBase

        ''' <summary>
        ''' A new bulletin starts with the localized "untitled" title from the resources.
        ''' </summary>
        Public Sub New()
            Me.ItemType = Enums.NewsItemTypeEnum.Bulletin
            Me.Title = My.Resources.DatabaseResources.UntitledBulletinText
        End Sub

        Public Sub New(fromItem As NewsItemBase)
            MyBase.New(fromItem)
            Me.ItemType = Enums.NewsItemTypeEnum.Bulletin
            ' Converting some other kind of news item into a bulletin leaves IsLocked at False.
            If TypeOf fromItem Is BulletinInfo Then
                With CType(fromItem, BulletinInfo)
                    Me.IsLocked = .IsLocked
                End With
            End If

        End Sub

        Private _ItemType As Enums.NewsItemTypeEnum
        ''' <summary>
        ''' Unlike IsLocked, this setter stores the value without raising PropertyChanged.
        ''' </summary>
        Public Overrides Property ItemType As Enums.NewsItemTypeEnum
            Get
                Return _ItemType
            End Get
            Set(value As Enums.NewsItemTypeEnum)
                _ItemType = value
            End Set
        End Property

        Private _IsLocked As Boolean
        <DataMember(IsRequired:=False, EmitDefaultValue:=False)>
        Public Property IsLocked As Boolean
            Get
                Return Me._IsLocked
            End Get
            Set(value As Boolean)
                If Not _IsLocked.Equals(value) Then
                    _IsLocked = value
                    NotifyPropertyChanged("IsLocked")
                End If
            End Set
        End Property


    End Class
End Namespace
