Imports System.ComponentModel

''' <summary>
''' Stores a preset item (i.e a single generic setting that can be presented).
''' </summary>
Public Class PresetItem
   Implements INotifyPropertyChanged

#Region " Notification Events "

   ''' <summary>Property Changed Event</summary>
   Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
   ''' <summary>
   ''' Notifies that a property value has changed.
   ''' </summary>
   ''' <param name="propName">The property name.</param>
   Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
   End Sub

#End Region

#Region " Public Properties "

   ''' <summary>The preset Item name.</summary>
   Public Property PresetName As String
      Get
         Return _PresetName
      End Get
      Set(value As String)
         ' String Equals is ordinal and case-sensitive, so a change of case alone still raises
         ' PropertyChanged. While the name is Nothing, any assignment raises it.
         If _PresetName IsNot Nothing AndAlso _PresetName.Equals(value) Then Exit Property
         _PresetName = value
         NotifyPropertyChanged(NameOf(PresetName))
      End Set
   End Property
   Private _PresetName As String = ""

   ''' <summary>The item within the settings of the data object to save.</summary>
   Public Property PresetSettings As String
      Get
         Return _PresetSettings
      End Get
      Set(value As String)
         If _PresetSettings IsNot Nothing AndAlso _PresetSettings.Equals(value) Then Exit Property
         _PresetSettings = value
         NotifyPropertyChanged(NameOf(PresetSettings))
      End Set
   End Property
   ''' <summary>
   ''' Unlike PresetName, this starts as Nothing until it is set.
   ''' </summary>
   Private _PresetSettings As String

#End Region

   ''' <summary>
   ''' Blank constructor for the class.
   ''' </summary>
   Public Sub New()
   End Sub

   ''' <summary>
   ''' Named constructor for the class.
   ''' </summary>
   ''' <param name="presetName">The preset name to save.</param>
   ''' <param name="presetSettings">The database preset item within the settings object.</param>
   Public Sub New(presetName As String, presetSettings As String)
      ' Assigning through the properties keeps their change checks. No handler can be attached
      ' yet, so no events reach listeners here.
      Me.PresetName = presetName
      Me.PresetSettings = presetSettings
   End Sub

End Class
