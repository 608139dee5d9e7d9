' Code-behind for a view tile that lists the advert breaks of one split station and lets the user
' page through them hour by hour. The host supplies the database, settings, user and a
' SplitPlayer. StartTile reloads the station settings and, when a SplitPlayer is present, builds a
' SplitStationViewModel anchored on the player's current break and loads its breaks on a
' background task. StopTile drops both the player and the view model. The station lock and media
' columns round-trip through SetXml and GetXml, and three commands shift the view model's time
' window.
Imports GaldeLio.MyriadDatabaseCore6
Imports System.ComponentModel
Imports GaldeLio.MyriadPlayoutCore6.Splits
Imports System.Xml.Linq
Imports Prism.Commands
Imports GaldeLio.Common6.Metrics

Namespace Splits

	Partial Public Class SplitStationView
		Implements IViewTileDatabase
		Implements IViewTileSplitStation
		Implements INotifyPropertyChanged

		''' <summary>
		''' Every setter below calls this only after its value has actually changed, so bindings are
		''' not refreshed needlessly.
		''' </summary>
		Protected Friend Sub NotifyPropertyChanged(propName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
		End Sub

		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Public ReadOnly Property HasRibbon As Boolean = False Implements IViewTile.HasRibbon

		Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised

		Public Property SharedSettings As SharedSettings Implements IViewTileDatabase.SharedSettings

		Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase

		Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback

		Private _CurrentUser As MyriadUser

		Public Property CurrentUser As MyriadUser Implements IViewTileDatabase.CurrentUser
			Get
				Return _CurrentUser
			End Get
			Set(value As MyriadUser)
				' While the field is Nothing the setter always assigns and notifies, even when the
				' new value is Nothing as well.
				If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
					_CurrentUser = value
					NotifyPropertyChanged("CurrentUser")
				End If

			End Set
		End Property

		''' <summary>
		''' Logging out needs no work in this tile.
		''' </summary>
		Public Sub ProcessUserLoggingOut() Implements IViewTileDatabase.ProcessUserLoggingOut

		End Sub

		Public ReadOnly Property TileTitle As String Implements IViewTile.TileTitle
			Get
				Return My.Resources.PlayoutStringResources.SplitStationText
			End Get
		End Property

		Public ReadOnly Property MetricsWatcher As ViewWatcher = New ViewWatcher(Me) Implements IViewTile.MetricsWatcher

		''' <summary>
		''' -1 means the tile follows whatever station it is given; any value of 0 or more pins the
		''' tile to that station.
		''' </summary>
		Private _LockToStationId As Integer = -1

		Public Property LockToStationId As Integer Implements IViewTileSplitStation.LockToStationId
			Get
				Return _LockToStationId
			End Get
			Set(Value As Integer)
				' A lock of 0 or more is pushed into StationId so the backing field agrees with
				' it. For example, a lock of 3 sets StationId to 3. Going back to -1 leaves
				' _StationId unchanged.
				If Not _LockToStationId.Equals(Value) Then
					_LockToStationId = Value
					If _LockToStationId >= 0 Then
						StationId = _LockToStationId
					End If
					NotifyPropertyChanged("LockToStationId")
				End If
			End Set
		End Property

		Private _StationId As Integer = -1

		Public Property StationId As Integer Implements IViewTileSplitStation.StationId
			Get
				' While locked, the getter ignores _StationId entirely.
				If _LockToStationId >= 0 Then
					Return _LockToStationId
				Else
					Return _StationId
				End If
			End Get
			Set(Value As Integer)
				' The lock overrides incoming values only once MyriadDatabase is set. Before that,
				' _StationId can hold another value, but the getter still reports the lock.
				If Not Me.MyriadDatabase Is Nothing AndAlso _LockToStationId >= 0 Then
					Value = _LockToStationId
				End If
				If Not _StationId.Equals(Value) Then
					_StationId = Value
					NotifyPropertyChanged("StationId")
				End If
			End Set
		End Property

		Private _AttributesStationId As Integer

		Public Property AttributesStationId As Integer
			Get
				Return _AttributesStationId
			End Get
			Set(Value As Integer)
				If Not _AttributesStationId.Equals(Value) Then
					_AttributesStationId = Value
					NotifyPropertyChanged("AttributesStationId")
				End If
			End Set
		End Property


		Private _SplitPlayer As SplitPlayerBase

		Public Property SplitPlayer As SplitPlayerBase Implements IViewTileSplitStation.SplitPlayer
			Get
				Return _SplitPlayer
			End Get
			Set(Value As SplitPlayerBase)
				' Equality check as in CurrentUser: a Nothing field always takes the new value.
				If _SplitPlayer Is Nothing OrElse Not _SplitPlayer.Equals(Value) Then
					_SplitPlayer = Value
					NotifyPropertyChanged("SplitPlayer")
				End If
			End Set
		End Property

        ''' <summary>
        ''' MyriadDatabase is used without a null check, so the host must assign it before starting
        ''' the tile.
        ''' </summary>
        Public Sub StartTile() Implements IViewTile.StartTile
			'The StationSettings and the MyriadUser may have changed while the HomeView was open
			StationSettings = MyriadDatabase.GetStationSettings(StationId, False)
			

			'Do we have a SplitPlayer?
			If Not SplitPlayer Is Nothing Then
				'Migrate the content of the SplitPlayer into our ViewModel
				ViewModel = New SplitStationViewModel(MyriadDatabase, StationId, SplitPlayer) With {.AutoFollowPlayingBreaks = True}
				' Date.MinValue means the player has no current break. In that case the window
				' starts at the top of the current UTC hour, so 14:37 UTC becomes 14:00 today.
				If Not _SplitPlayer Is Nothing AndAlso _SplitPlayer.CurrentAdvertBreakDateTimeUtc > Date.MinValue Then
					ViewModel.StartDateTimeUtc = _SplitPlayer.CurrentAdvertBreakDateTimeUtc
				Else
					ViewModel.StartDateTimeUtc = Date.UtcNow.Date.AddHours(Date.UtcNow.Hour)
				End If
                ' The view model is captured here so the background task can tell whether
                ' RestartTile or StopTile has replaced it since. If so, the task skips loading.
                ' Errors are logged because nothing awaits this task.
                Dim vm As SplitStationViewModel = ViewModel
                Task.Run(Async Function() As Task
							 'Load the data
							 Try
								 If vm IsNot ViewModel Then Return
								 Await vm.ReadBreaksAsync(True)
							 Catch ex As Exception
								 ___BRDebug.AppendException(ex)
							 End Try
						 End Function)
            Else
                ViewModel = Nothing
			End If

		End Sub
        Public Sub RestartTile() Implements IViewTile.RestartTile
            ' Restarting simply rebuilds. The ViewModel setter disposes the previous view model
            ' when the new one is assigned.
            StartTile()
        End Sub
        Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile
            ' Clearing ViewModel disposes the current one through its setter. The unloading flag
            ' is not consulted.
            SplitPlayer = Nothing
            ViewModel = Nothing
        End Sub

		Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean Implements IViewTile.SetXml
			' A missing settings element resets everything to the same defaults as the field
			' initializers.
			If x Is Nothing Then
				LockToStationId = -1
				ShowMediaId = True
				ShowMediaExternalReference = False
			Else
				' Each missing child element falls back to the default given here. Assigning
				' LockToStationId also moves StationId when the lock is 0 or more.
				LockToStationId = XmlFn.ReadSettingFromXml(Of Integer)(x, "lockToStationId", -1)
				ShowMediaId = XmlFn.ReadSettingFromXml(Of Boolean)(x, "showMediaId", True)
				ShowMediaExternalReference = XmlFn.ReadSettingFromXml(Of Boolean)(x, "showMediaExternalReference", False)
			End If
			Return True
		End Function

		Public Function GetXml() As XElement Implements IViewTile.GetXml
			' Writes the same element names that SetXml reads back, so a saved layout restores the
			' lock and both media columns.
			Dim x As New XElement("splitStationViewSettings")
			x.Add(XmlFn.ToXElement(LockToStationId, "lockToStationId"))
			x.Add(XmlFn.ToXElement(ShowMediaId, "showMediaId"))
			x.Add(XmlFn.ToXElement(ShowMediaExternalReference, "showMediaExternalReference"))
			Return x
		End Function


		Private _StationSettings As StationSettings

        Public Property StationSettings As StationSettings
            Get
                Return _StationSettings
            End Get
            Set(value As StationSettings)
                ' A Nothing field always takes the new value, matching the other reference-typed
                ' properties.
                If _StationSettings Is Nothing OrElse Not _StationSettings.Equals(value) Then
                    _StationSettings = value
                    NotifyPropertyChanged("StationSettings")
                End If
            End Set
        End Property

        Private _ShowMediaId As Boolean = True

        ''' <summary>
        ''' Marked as a layout setting alongside ShowMediaExternalReference. Both are persisted by
        ''' GetXml.
        ''' </summary>
        <ViewTileLayoutSetting>
        Public Property ShowMediaId As Boolean
            Get
                Return _ShowMediaId
            End Get
            Set(Value As Boolean)
                If Not _ShowMediaId.Equals(Value) Then
                    _ShowMediaId = Value
                    NotifyPropertyChanged("ShowMediaId")
                End If
            End Set
        End Property

        Private _ShowMediaExternalReference As Boolean

        <ViewTileLayoutSetting>
        Public Property ShowMediaExternalReference As Boolean
            Get
                Return _ShowMediaExternalReference
            End Get
            Set(Value As Boolean)
                If Not _ShowMediaExternalReference.Equals(Value) Then
                    _ShowMediaExternalReference = Value
                    NotifyPropertyChanged("ShowMediaExternalReference")
                End If
            End Set
        End Property


#Region "ViewModel"
        Private _ViewModel As SplitStationViewModel

        Public Property ViewModel As SplitStationViewModel
            Get
                Return _ViewModel
            End Get
            Set(value As SplitStationViewModel)
                ' The outgoing view model is disposed before it is replaced. Assigning the same
                ' instance again does nothing, so that instance is not disposed.
                If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
                    If _ViewModel Is Nothing = False Then _ViewModel.Dispose()
                    _ViewModel = value
                    NotifyPropertyChanged("ViewModel")
                End If
            End Set
        End Property

#End Region


#Region "Commands"
        ''' <summary>
        ''' All three commands are always executable. Their handlers check for a missing view model
        ''' or player themselves.
        ''' </summary>
        Private _HomeCommand As New Prism.Commands.DelegateCommand(AddressOf HomeAsync, AddressOf CanHome)
        Public ReadOnly Property HomeCommand As Prism.Commands.DelegateCommand
            Get
                Return Me._HomeCommand
            End Get
        End Property

        Private Function CanHome() As Boolean
            Return True
        End Function

        Private Async Sub HomeAsync()
            ' Unlike StartTile, this rounds down to the start of the break's hour. A break at
            ' 09:45 UTC gives a window starting at 09:00. Nothing happens when there is no current
            ' break.
            If SplitPlayer IsNot Nothing AndAlso ViewModel IsNot Nothing AndAlso SplitPlayer.CurrentAdvertBreakDateTimeUtc > Date.MinValue Then
                ViewModel.StartDateTimeUtc = SplitPlayer.CurrentAdvertBreakDateTimeUtc.Date.AddHours(SplitPlayer.CurrentAdvertBreakDateTimeUtc.Hour)
                Await ViewModel.ReadBreaksAsync
            End If

        End Sub

        Private _ScrollUpCommand As New Prism.Commands.DelegateCommand(AddressOf ScrollUpAsync, AddressOf CanScrollUp)
        Public ReadOnly Property ScrollUpCommand As Prism.Commands.DelegateCommand
            Get
                Return Me._ScrollUpCommand
            End Get
        End Property

        Private Function CanScrollUp() As Boolean
            Return True
        End Function

        Private Async Sub ScrollUpAsync()
            If ViewModel Is Nothing Then Exit Sub
            ' Moves the window back by one page of NumberHours and reloads. For example, a 12:00
            ' start with NumberHours 3 becomes 09:00.
            ViewModel.StartDateTimeUtc -= TimeSpan.FromHours(ViewModel.NumberHours)
            Await ViewModel.ReadBreaksAsync
        End Sub

        Private _ScrollDownCommand As New Prism.Commands.DelegateCommand(AddressOf ScrollDownAsync, AddressOf CanScrollDown)
        Public ReadOnly Property ScrollDownCommand As Prism.Commands.DelegateCommand
            Get
                Return Me._ScrollDownCommand
            End Get
        End Property

        Private Function CanScrollDown() As Boolean
            Return True
        End Function

        Private Async Sub ScrollDownAsync()
            If ViewModel Is Nothing Then Exit Sub
            ' Mirror of ScrollUpAsync: moves the window forward one page, so 12:00 with
            ' NumberHours 3 becomes 15:00, then reloads.
            ViewModel.StartDateTimeUtc += TimeSpan.FromHours(ViewModel.NumberHours)
            Await ViewModel.ReadBreaksAsync
        End Sub

#End Region

    End Class

End Namespace
