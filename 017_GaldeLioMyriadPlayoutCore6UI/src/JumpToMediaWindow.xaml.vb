' Provides a dialog for entering a numeric media id one digit at a time, from on-screen buttons or
' the main and numeric keypad digit keys, with backspace and a search for the next available id.
' Every change goes through the MediaId setter, which raises PropertyChanged and passes the new id
' to SelectionChangedCallback, so all entry paths notify both. Digits are appended by string
' concatenation and converted back to Integer, so the id stays a number throughout. The digit
' count is capped by MaxMediaIdLength, which is read from the database settings when the window is
' constructed.
Imports System.Windows
Imports System.Windows.Input
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
'''   Interaction logic for JumpToMediaWindow.xaml
''' </summary>
Partial Public Class JumpToMediaWindow
  Implements IDisposable
  Implements System.ComponentModel.INotifyPropertyChanged
  Private ReadOnly _WindowWatcher As Object = New WindowWatcher(Me)

  Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
  End Sub



  Public Delegate Sub SelectionChangedCallbackDelegate(ByVal currentMediaId As Integer)
  Property SelectionChangedCallback As SelectionChangedCallbackDelegate
  Private _MyriadMedia As MyriadMedia
  Private _MediaId As Integer = 0
  Private _InitialFindFromMediaId As Integer = 0
  ''' <summary>
  ''' The setter does nothing when the value is unchanged, so the callback fires only on real
  ''' changes, and it fires for every entry path.
  ''' </summary>
  Property MediaId As Integer
    Get
      Return _MediaId
    End Get
    Set(value As Integer)
      If Not value = _MediaId Then
        _MediaId = value
        NotifyPropertyChanged("MediaId")
        If _SelectionChangedCallback IsNot Nothing Then
          _SelectionChangedCallback.Invoke(_MediaId)
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' The default of 8 is replaced in the constructor by the database's maximum media reference
  ''' length.
  ''' </summary>
  Private _MaxMediaIdLength As Short = 8
  Property MaxMediaIdLength As Short
    Get
      Return _MaxMediaIdLength
    End Get
    Set(value As Short)
      If Not value = _MaxMediaIdLength Then
        _MaxMediaIdLength = value
        NotifyPropertyChanged("MaxMediaIdLength")
      End If
    End Set
  End Property
  Public Sub New(ByVal initialValue As Integer, ByVal initialFindFromMediaId As Integer, ByVal myriadMedia As MyriadMedia)
    InitializeComponent()
    Me._MyriadMedia = myriadMedia
    Me._InitialFindFromMediaId = initialFindFromMediaId
    ' Values of zero or less are ignored, leaving MediaId at 0 with no notification or callback.
    If initialValue > 0 Then
      Me.MediaId = initialValue
    End If
    Me.MaxMediaIdLength = myriadMedia.MyriadDatabase.DatabaseSettings.MaximumMediaReferenceLength

  End Sub
  Protected Overrides Sub OnSourceInitialized(e As System.EventArgs)
    If TelerikMethods.Current.IsDarkTheme Then
      BackgroundColourManager.HookWindowForBackground(Me)
    End If
  End Sub


  Shared Property OkCommand
  Private Sub OkCommand_Executed(sender As Object, e As ExecutedRoutedEventArgs)
    Me.DialogResult = True
  End Sub

  Private Sub OkCommand_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
    ' Dialog confirmation is allowed only once a positive id has been entered.
    e.CanExecute = Me._MediaId > 0
  End Sub
  Shared Property AddNumberCommand
  Private Sub AddNumber_Executed(sender As Object, e As ExecutedRoutedEventArgs)
    Dim btn As System.Windows.Controls.Button = TryCast(e.Source, System.Windows.Controls.Button)
    If btn IsNot Nothing Then
      ' The button caption is appended to the current digits and the text converted back to
      ' Integer; starting from 0, "0" & "5" gives "05", which becomes 5.
      Me.MediaId = (Me._MediaId & btn.Content.ToString())
    End If
  End Sub

  Private Sub AddNumber_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
    If e.Source Is zeroButton Then
      e.CanExecute = Me._MediaId.ToString().Length < Me._MaxMediaIdLength And Me._MediaId.ToString().Length > 0
    Else
      e.CanExecute = Me._MediaId.ToString().Length < Me._MaxMediaIdLength
    End If
  End Sub

  Shared Property DeleteNumberCommand

  Private Sub DeleteNumberCommand_Executed(sender As Object, e As ExecutedRoutedEventArgs)
    ' Drops the last digit, so 123 becomes "12" and then 12; for a single digit such as 7 the text
    ' becomes empty and Val returns 0.
    Me.MediaId = Val(Me._MediaId.ToString().Remove(Me._MediaId.ToString().Length - 1))
  End Sub

  Private Sub DeleteNumberCommand_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
    e.CanExecute = Me._MediaId.ToString().Length > 0

  End Sub


  Private _FindNextAvailableCommand As New Prism.Commands.DelegateCommand(AddressOf Me.ExecuteFindNextAvailable)
  Public ReadOnly Property FindNextAvailableCommand As Prism.Commands.DelegateCommand
    Get
      Return _FindNextAvailableCommand
    End Get
  End Property
  Private Sub ExecuteFindNextAvailable()
    If Me._MyriadMedia IsNot Nothing Then
      ' The search starts just after the entered id, or just after the id supplied at construction
      ' when nothing has been entered yet.
      Dim findFromId As Integer = Me._InitialFindFromMediaId
      If Me._MediaId > 0 Then
        findFromId = Me._MediaId
      End If
      Dim nextAvailableId As Integer = Me._MyriadMedia.ReadFirstAvailableId(findFromId + 1, False)
      ' The found id is used only if IsMediaIdValid accepts it; otherwise MediaId is left
      ' unchanged.
      If Me._MyriadMedia.IsMediaIdValid(nextAvailableId) Then
        Me.MediaId = nextAvailableId
      End If

    End If
  End Sub

  Private Sub JumpToMediaWindow_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    Select Case e.Key
      ' Marking the key handled stops it reaching other handlers even when the digit is rejected
      ' because of the length limit.
      Case Key.D0 To Key.D9
        e.Handled = True
        If Me._MediaId.ToString().Length() < Me._MaxMediaIdLength AndAlso (Not (e.Key = Key.D0 And Me._MediaId.ToString().Length() = 0)) Then
          ' Main keyboard digit keys are numbered consecutively from Key.D0 = 34, so for example
          ' Key.D7 (41) minus 34 gives digit 7.
          Me.MediaId = (Me._MediaId & CInt(e.Key - 34).ToString())
        End If

      Case Key.NumPad0 To Key.NumPad9
        e.Handled = True
        If Me._MediaId.ToString().Length() < Me._MaxMediaIdLength AndAlso (Not (e.Key = Key.NumPad0 And Me._MediaId.ToString().Length() = 0)) Then
          ' Numeric keypad keys start at Key.NumPad0 = 74, so Key.NumPad3 (77) minus 74 gives
          ' digit 3.
          Me.MediaId = (Me._MediaId & CInt(e.Key - 74).ToString())
        End If

    End Select


  End Sub

  Private _DisposedValue As Boolean = False          ' To detect redundant calls

  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not _DisposedValue Then
      If disposing Then
        ' Clearing the callback means later MediaId changes no longer reach the caller.
        _SelectionChangedCallback = Nothing
      End If
    End If
    _DisposedValue = True
  End Sub

#Region " IDisposable Support "
  ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region
End Class
