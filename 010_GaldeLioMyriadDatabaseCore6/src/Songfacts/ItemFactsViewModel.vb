' Holds song facts and artist facts as separate lists and exposes whichever one FactType selects
' through Facts, raising PropertyChanged for each change. Setting FactType copies the chosen
' source list into Facts, so a view reads Facts while Songfacts and Artistfacts keep the sources.
' ArtistIndex is stored alongside with change notification only.
Imports GaldeLio.Common6.Songfacts
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace Songfacts
Public Class ItemFactsViewModel
   Implements ComponentModel.INotifyPropertyChanged

#Region " Notification Events "
   ''' <summary>Property Changed Event</summary>
   Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
   ''' <summary>
   ''' Notifies that a property value has changed.
   ''' </summary>
   ''' <param name="propName">The property name.</param>
   Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
   End Sub
#End Region

#Region " Public Properties "

   ''' <summary>The list of facts to display (no longer serialised)</summary>
   <JsonIgnore>
   <IgnoreDataMember>
   Public Property Facts As List(Of ItemFactViewModel)
      Get
         ' The list is created lazily, so readers never get Nothing.
         If _Facts Is Nothing Then _Facts = New List(Of ItemFactViewModel)
         Return _Facts
      End Get
      Set(value As List(Of ItemFactViewModel))
         ' List equality is by reference, so a different list with the same items still replaces
         ' the current one.
         If _Facts IsNot Nothing AndAlso _Facts.Equals(value) Then Exit Property
         ' The outgoing list is emptied before the swap. FactType passes in copies made with
         ' ToList, so clearing them leaves Songfacts and Artistfacts intact, but a source list
         ' assigned here directly would be emptied on the next replacement.
         If _Facts IsNot Nothing Then _Facts.Clear()
         _Facts = value
         NotifyPropertyChanged(NameOf(Facts))
      End Set
   End Property
   Private _Facts As List(Of ItemFactViewModel)

   ''' <summary>The list of Song facts.</summary>
   Public Property Songfacts As List(Of ItemFactViewModel)
      Get
         Return _Songfacts
      End Get
      Set(value As List(Of ItemFactViewModel))
         If _Songfacts IsNot Nothing AndAlso _Songfacts.Equals(value) Then Exit Property
         _Songfacts = value
         NotifyPropertyChanged(NameOf(Songfacts))
      End Set
   End Property
   Private _Songfacts As List(Of ItemFactViewModel)

   ''' <summary>The list of artist facts.</summary>
   Public Property Artistfacts As List(Of ItemFactViewModel)
      Get
         Return _Artistfacts
      End Get
      Set(value As List(Of ItemFactViewModel))
         If _Artistfacts IsNot Nothing AndAlso _Artistfacts.Equals(value) Then Exit Property
         _Artistfacts = value
         NotifyPropertyChanged(NameOf(Artistfacts))
      End Set
   End Property
   Private _Artistfacts As List(Of ItemFactViewModel)

   ''' <summary>
   ''' The type of facts currently being processed.
   ''' </summary>
   Public Property FactType As FactsTypeEnum
      Get
         Return _FactType
      End Get
      Set(value As FactsTypeEnum)
         ' Setting the same type again exits here, so Facts is not rebuilt from later changes to
         ' Songfacts or Artistfacts.
         If _FactType.Equals(value) Then Exit Property
         _FactType = value
         Select Case _FactType
            Case FactsTypeEnum.Songfacts
               ' A Nothing source yields Nothing here, which the Facts getter turns into an empty
               ' list on the next read.
               Facts = Songfacts?.ToList
            Case FactsTypeEnum.Artistfacts
               Facts = Artistfacts?.ToList
            Case FactsTypeEnum.Unknown
               Facts = Nothing
         End Select
         ' This is raised after Facts has been swapped and notified, so FactType handlers already
         ' see the new list.
         NotifyPropertyChanged(NameOf(FactType))
      End Set
   End Property
   Private _FactType As FactsTypeEnum

   ''' <summary>Index of current artist when showing artist facts.</summary>
   Public Property ArtistIndex As Integer
      Get
         Return _ArtistIndex
      End Get
      Set(value As Integer)
         If _ArtistIndex.Equals(value) Then Exit Property
         _ArtistIndex = value
         NotifyPropertyChanged(NameOf(ArtistIndex))
      End Set
   End Property
   Private _ArtistIndex As Integer

#End Region

End Class

End Namespace
