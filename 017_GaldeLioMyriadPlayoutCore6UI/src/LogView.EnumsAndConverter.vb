' Declares the LogView's highlight delegate, its scroll, selection and restart-notification enums,
' and a multi-value converter that decides how a log row shows its selection state. The converter
' takes four bound values in a fixed order: the row's sequence, the selection start sequence, the
' selection end sequence and the current selection type. It passes the selection type through only
' when the row lies in that range, and it returns None in every other case.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.Validation
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GongSolutions.Wpf.DragDrop
Imports System.Windows.Data
Imports System.Windows.Threading

Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl

#Region "Declarations"

    Public Delegate Sub HighlitItemChangedEventEventHandler(qaeLogItemViewModel As QaeLogItemViewModel)

    Private Enum LogScrollTimerActionEnum
        None
        Disable
        ScrollUp
        ScrollDown
    End Enum

    ''' <summary>
    ''' All members are negative numbers.
    ''' </summary>
    Public Enum PreserveLogViewSelection
        ResetToFirst = -1
        PreserveIndex = -2
        PreserveSequence = -3
        ScrollToSequence = -4
        DontSelect = -99 'use when the log is not updated and the caller will select an item
    End Enum

    ''' <summary>
    ''' Indicates whether and how the LogView will display notifications when routine scheduled restarts are about to occur.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum RestartNotificationEnum
        Disabled = 0
        Instant = 1
        Delayed = 2
    End Enum

#End Region

End Class

Public Class LogItemIsSelectedConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IMultiValueConverter.Convert

        ' A missing value or one of the wrong type, such as DependencyProperty.UnsetValue from an
        ' unresolved binding, yields None instead of throwing.
        If values Is Nothing OrElse values.Count < 4 Then
            Return LogItemSelectedEnum.None
        ElseIf TypeOf values(0) IsNot LogItemSequence Then
            Return LogItemSelectedEnum.None
        ElseIf TypeOf values(1) IsNot LogItemSequence Then
            Return LogItemSelectedEnum.None
        ElseIf TypeOf values(2) IsNot LogItemSequence Then
            Return LogItemSelectedEnum.None
        ElseIf TypeOf values(3) IsNot LogItemSelectedEnum Then
            Return LogItemSelectedEnum.None
        End If

        Dim selectionType As LogItemSelectedEnum = values(3)
        If selectionType = LogItemSelectedEnum.None Then
            Return LogItemSelectedEnum.None
        End If

        Dim item As LogItemSequence = values(0)
        Dim sel_start As LogItemSequence = values(1)
        Dim sel_end As LogItemSequence = values(2)

        ' A SequenceBase of zero on the item or on either end of the range is treated as no
        ' sequence, so the row is not highlighted.
        If item.SequenceBase = 0 Then Return LogItemSelectedEnum.None
        If sel_start.SequenceBase = 0 Then Return LogItemSelectedEnum.None
        If sel_end.SequenceBase = 0 Then Return LogItemSelectedEnum.None

        ' IsInRange decides membership. For example, if the selection type is any value other than
        ' None, a row inside the range returns that value and a row outside returns None.
        If item.IsInRange(sel_start, sel_end) Then
            Return selectionType
        Else
            Return LogItemSelectedEnum.None
        End If

    End Function

    ''' <summary>
    ''' The conversion is one-way; nothing is converted back to the sources.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As Globalization.CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Return Nothing
    End Function

End Class
