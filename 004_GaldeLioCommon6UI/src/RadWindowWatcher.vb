Imports System.Collections.Generic

Imports System.Windows

Imports Telerik.Windows.Controls


''' <summary>
''' Reports telemetry data about the usage of a specific RadWindow
''' </summary>
Public Class RadWindowWatcher

	Inherits Metrics.ViewWatcher


	''' <summary>
	''' The window being watched
	''' </summary>
	Private WithEvents _WatchedWindow As RadWindow


	''' <summary>
	''' Whether or not <see cref="Metrics.ViewWatcher.TrackPageView"/> has been called
	''' </summary>
	Private _ReportedPageView As Boolean = False

#Region "Initialization"

	''' <summary>
	''' CTOR
	''' </summary>
	''' <param name="watchedItem">The window being monitored</param>
	Public Sub New(ByVal watchedItem As Telerik.Windows.Controls.RadWindow)
		' The base is always built with True here; the two-argument constructor replaces the
		' timer setting afterwards.
		MyBase.New(watchedItem, True)

		' Assigning the WithEvents field hooks the Loaded and Closed handlers below; setting
		' it to Nothing unhooks them.
		Me._WatchedWindow = watchedItem
	End Sub

	''' <summary>
	''' CTOR
	''' </summary>
	''' <param name="watchedItem">The window being monitored</param>
	''' <param name="timerEnabled">When true the reporting timer is started</param>
	Public Sub New(ByVal watchedItem As Telerik.Windows.Controls.RadWindow, ByVal timerEnabled As Boolean)
		' Chains first so the window is hooked before the timer setting is applied.
		Me.New(watchedItem)

		MyBase.TimerEnabled = timerEnabled
	End Sub

#End Region ' Initialization

#Region "Event Handlers"

	''' <summary>
	''' Once the window is loaded we can count it as being "visited"
	''' </summary>
	Private Sub _Window_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles _WatchedWindow.Loaded
		' WPF can raise Loaded more than once for the same window, so only the first one is
		' reported as a page view.
		If (Not Me._ReportedPageView) Then
			Me._ReportedPageView = True
			' Sends the elapsed time of the base stopwatch at that first load.
			MyBase.TrackPageView(Nothing, Nothing, MyBase._Stopwatch.Elapsed)
		End If
	End Sub

	''' <summary>
	''' Unhook stuff
	''' </summary>
	Private Sub _Window_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles _WatchedWindow.Closed
		' Unhook the event handlers
		Me._WatchedWindow = Nothing
	End Sub

#End Region ' Event Handlers

#Region "Public interface"

	''' <summary>
	''' Common method for handling OK button
	''' </summary>
	Public Sub UserClickedOk()
		MyBase.TrackEvent("OkClicked")
	End Sub

	''' <summary>
	''' Common method for handling OK button
	''' </summary>
	Public Sub UserClickedOk(ByVal info As String)
		' The caller's text goes under a single "info" key; a Nothing value is still accepted
		' because Dictionary only rejects Nothing keys.
		Dim props As New Dictionary(Of String, String)
		props.Add("info", info)

		' Same event name as the parameterless overload, so both forms report as one event.
		MyBase.TrackEvent("OkClicked", props, Nothing)
	End Sub

	''' <summary>
	''' Common method for handling Cancel button
	''' </summary>
	Public Sub UserClickedCancel()
		MyBase.TrackEvent("CancelClicked")
	End Sub

	''' <summary>
	''' Common method for handling Cancel button
	''' </summary>
	Public Sub UserClickedCancel(ByVal info As String)
		Dim props As New Dictionary(Of String, String)
		props.Add("info", info)

		MyBase.TrackEvent("CancelClicked", props, Nothing)
	End Sub

	''' <summary>
	''' Common method for handling Apply button
	''' </summary>
	Public Sub UserClickedApply()
		MyBase.TrackEvent("ApplyClicked")
	End Sub

	''' <summary>
	''' Common method for handling Apply button
	''' </summary>
	Public Sub UserClickedApply(ByVal info As String)
		Dim props As New Dictionary(Of String, String)
		props.Add("info", info)

		MyBase.TrackEvent("ApplyClicked", props, Nothing)
	End Sub

#End Region ' Public interface

End Class
