' DOCItem keeps a day offset, plus either an hour offset or a fixed hour, in step with two
' strings: a readable Summary and a compact Expression. Setting DayValue, HourOffset, FixedHour or
' HourMode calls BuildSummary, which then calls BuildExpression and reports the new expression to
' the owning DateOffsetControl. Setting Expression goes the other way and parses the string back
' into those fields. Each setter acts only when the value really differs, and that check is what
' ends the loop between the two directions.
#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Expression Items "

Public Class DOCItem
    Implements ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises the <see cref="PropertyChanged"/> event.
    ''' </summary>
    ''' <param name="propName">The name of the property whose value has changed.</param>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' BuildSummary and BuildExpression both read Suffix from this control and report changes
    ''' through its OnExpressionChanged, so it has to be set before any property changes.
    ''' </summary>
    Private _parent As DateOffsetControl

    Public Sub New(parent As DateOffsetControl)
        _parent = parent
    End Sub

    Private _DayValue As Int32
    Public Property DayValue As Int32
        Get
            Return _DayValue
        End Get
        Set(value As Int32)
            ' Assigning an equal value does nothing. This matters when ParseExpression sets a
            ' field to the value it already holds, because no rebuild or notification follows.
            If Not _DayValue.Equals(value) Then
                _DayValue = value
                BuildSummary()
                Call NotifyPropertyChanged("DayValue")
            End If
        End Set
    End Property
    Private _HourOffset As Int32
    Public Property HourOffset As Int32
        Get
            Return _HourOffset
        End Get
        Set(value As Int32)
            If Not _HourOffset.Equals(value) Then
                _HourOffset = value
                BuildSummary()
                Call NotifyPropertyChanged("HourOffset")
            End If
        End Set
    End Property
    Private _FixedHour As Int32
    Public Property FixedHour As Int32
        Get
            Return _FixedHour
        End Get
        Set(value As Int32)
            If Not _FixedHour.Equals(value) Then
                _FixedHour = value
                BuildSummary()
                Call NotifyPropertyChanged("FixedHour")
            End If
        End Set
    End Property
    Private _HourMode As DateOffsetControl.HourModeEnum = DateOffsetControl.HourModeEnum.Offset
    Public Property HourMode As DateOffsetControl.HourModeEnum
        Get
            Return _HourMode
        End Get
        Set(value As DateOffsetControl.HourModeEnum)
            If Not _HourMode.Equals(value) Then
                _HourMode = value
                BuildSummary()
                Call NotifyPropertyChanged("HourMode")
            End If
        End Set
    End Property
    Private _Expression As String
    Public Property Expression As String
        Get
            Return _Expression
        End Get
        Set(value As String)
            ' A Nothing backing field always lets the first assignment through. Parsing can
            ' already rebuild and overwrite _Expression with its normalised form before this
            ' PropertyChanged is raised.
            If _Expression Is Nothing OrElse Not _Expression.Equals(value) Then
                _Expression = value
                OnExpressionChanged(_Expression)
                Call NotifyPropertyChanged("Expression")
            End If
        End Set
    End Property
    Private _Summary As String
    Public Property Summary As String
        Get
            Return _Summary
        End Get
        Set(value As String)
            ' Unlike the other setters, Summary triggers no rebuild, because BuildSummary is what
            ' assigns it.
            If _Summary Is Nothing OrElse Not _Summary.Equals(value) Then
                _Summary = value
                Call NotifyPropertyChanged("Summary")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every integer lands in exactly one branch. For example, DayValue -3 in Offset mode with
    ''' HourOffset 0 produces the days-prior text filled with "3", then ", ", then the hour-when-run
    ''' text. The summary is rebuilt first, so both strings describe the same state.
    ''' </summary>
    Friend Sub BuildSummary()
        Dim sBuilder As New Text.StringBuilder
        If DayValue = 0 Then
            sBuilder.Append(My.Resources.DatabaseResources.DayWhenRunText)
        ElseIf DayValue = -1 Then
            sBuilder.Append(My.Resources.DatabaseResources.PreviousDayText)
        ElseIf DayValue < 0 Then
            sBuilder.Append(String.Format(My.Resources.DatabaseResources.ValueDaysPriorText, Math.Abs(DayValue).ToInvariantString))
        ElseIf DayValue = 1 Then
            sBuilder.Append(My.Resources.DatabaseResources.NextDayText)
        ElseIf DayValue > 0 Then
            sBuilder.Append(String.Format(My.Resources.DatabaseResources.ValueDaysAheadText, Math.Abs(DayValue).ToInvariantString))
        End If
        sBuilder.Append(", ")
        If HourMode = DateOffsetControl.HourModeEnum.Offset Then
            If HourOffset = 0 Then
                sBuilder.Append(My.Resources.DatabaseResources.HourWhenRunText)
            ElseIf HourOffset = -1 Then
                sBuilder.Append(My.Resources.DatabaseResources.PreviousHourText)
            ElseIf HourOffset < 0 Then
                sBuilder.Append(String.Format(My.Resources.DatabaseResources.ValueHoursPriorText, Math.Abs(HourOffset).ToInvariantString))
            ElseIf HourOffset = 1 Then
                sBuilder.Append(My.Resources.DatabaseResources.NextHourText)
            ElseIf HourOffset > 0 Then
                sBuilder.Append(String.Format(My.Resources.DatabaseResources.ValueHoursAheadText, Math.Abs(HourOffset).ToInvariantString))
            End If
        Else
            ' The hour is padded to two digits, so 7 becomes "07", followed by the parent's
            ' Suffix.
            sBuilder.Append(FixedHour.ToString("D2")).Append(_parent.Suffix)
        End If
        Summary = sBuilder.ToString
        BuildExpression()
    End Sub

    ''' <summary>
    ''' Negative numbers already carry their minus sign, so only positive ones need a "+". DayValue
    ''' -2 with HourOffset 3 gives "nowday-2Tnowhour+3". Zero offsets leave the number out, giving
    ''' "nowdayTnowhour". A fixed hour of 7 gives "nowdayT07" followed by the Suffix.
    ''' </summary>
    Private Sub BuildExpression()
        Dim sBuilder As New Text.StringBuilder("nowday")
        If DayValue < 0 Then
            sBuilder.Append(DayValue.ToInvariantString)
        ElseIf DayValue > 0 Then
            sBuilder.Append("+").Append(DayValue.ToInvariantString)
        End If
        sBuilder.Append("T")
        If HourMode = DateOffsetControl.HourModeEnum.Offset Then
            sBuilder.Append("nowhour")
            If HourOffset < 0 Then
                sBuilder.Append(HourOffset.ToInvariantString)
            ElseIf HourOffset > 0 Then
                sBuilder.Append("+").Append(HourOffset.ToInvariantString)
            End If
        Else
            sBuilder.Append(FixedHour.ToString("D2")).Append(_parent.Suffix)
        End If
        Dim sNew As String = sBuilder.ToString
        If _Expression Is Nothing OrElse Not _Expression.Equals(sNew) Then
            ' This writes the backing field directly, so the Expression setter does not parse the
            ' string again.
            _Expression = sNew
            NotifyPropertyChanged("Expression")
            _parent.OnExpressionChanged(_Expression)
        End If
    End Sub

    Private Sub OnExpressionChanged(newValue As String)
        ' A blank expression clears only the day and hour offsets. FixedHour and HourMode keep
        ' their values.
        If String.IsNullOrWhiteSpace(newValue) Then
            DayValue = 0
            HourOffset = 0
        Else
            ParseExpression(newValue)
            _parent.OnExpressionChanged(Expression)
        End If
    End Sub

    Private Sub ParseExpression(expr As String)
        ' A bare "nowday" resets every field and switches to Offset mode.
        If expr.Trim.ToLower = "nowday" Then
            DayValue = 0
            HourOffset = 0
            FixedHour = 0
            HourMode = DateOffsetControl.HourModeEnum.Offset
        Else
            ' "nowday+2Tnowhour-1" splits into "nowday+2" and "nowhour-1". Val reads the text
            ' after each prefix, giving 2 and -1. These pass through ToRange with bounds of ±365
            ' days and ±23 hours. An empty remainder gives Val 0.
            Dim items() As String = Split(expr, "T")
            For Each s As String In items.Select(Function(pItem) pItem.Trim.ToLower)
                ' Each assignment runs its own setter. A multi-part expression can therefore push
                ' intermediate expressions to the parent before every part has been applied.
                If Left(s, 6) = "nowday" Then
                    DayValue = CInt(ToRange(Val(Mid(s, 7)), -365, 365))
                ElseIf Left(s, 7) = "nowhour" Then
                    HourOffset = CInt(ToRange(Val(Mid(s, 8)), -23, 23))
                    HourMode = DateOffsetControl.HourModeEnum.Offset
                ElseIf IsNumeric(Left(s, 2)) Then
                    FixedHour = CInt(Left(s, 2))
                    HourMode = DateOffsetControl.HourModeEnum.Fixed
                End If
            Next
        End If
    End Sub

End Class

#End Region
