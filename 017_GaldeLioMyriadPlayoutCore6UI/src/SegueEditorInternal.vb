' Declares the delegate signatures and status values that the SegueEditor partial class uses for
' its save, station and status notifications.
Option Strict Off
Imports System.Data.SqlClient
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6.DatabaseSchemaHelpers
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.Extensions

Partial Public Class SegueEditor

    ''' <summary>
    ''' Handlers receive the editor itself and the LogItems it saved.
    ''' </summary>
    Public Delegate Sub SegueSavedEventHandler(ByVal sender As SegueEditor, ByVal items As LogItems)

    Public Delegate Sub SelectedStationChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    Public Delegate Sub StatusChangedEventHandler(ByVal sender As SegueEditor, ByVal newStatus As SegueEditor.StatusEnum)

    ''' <summary>
    ''' Idle shares value 0 with Stopped, so the two compare equal.
    ''' </summary>
    Public Enum StatusEnum As Integer
        Stopped = 0
        Playing = 1
        Recording = 2
        ' Nothing playing or recording.
        Idle = Stopped
    End Enum
End Class
