' Supplies the data points for the EditClockWindow chart. Each CategorySettings owns one
' CategoryDataPoint and keeps its position, label, colour and height in step with the
' AttributeWeighting it is given. The height comes from a station rules weighting when one is set,
' otherwise from the weighting itself. It is refreshed when a weighting is assigned and whenever
' the weighting reports a change to its Weighting property.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Windows.Controls.Primitives
Imports System.Windows.DragDrop
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports Telerik.Windows.Data
Imports System.Windows.Media.Animation
Imports GongSolutions.Wpf.DragDrop
Imports Telerik.Windows.Controls.Navigation
Imports Xceed.Wpf.Toolkit.Chart
Imports System.Windows.Media
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule

Namespace Schedule
Partial Public Class EditClockWindow
    Inherits System.Windows.Window


#Region "Chart"

    Public Class CategoryDataPoint
        Inherits DataPoint

        Public Property Color As Color
        ''' <summary>
        ''' When set, this overrides the attribute weighting as the point's Y value, but Y only
        ''' picks it up on the next UpdateChartDataPoint call.
        ''' </summary>
        Public StationRulesWeighting As Double?

    End Class

    Public Class CategorySettings
        Public ReadOnly Property ChartDataPoint As New CategoryDataPoint
        Private WithEvents _Weighting As AttributeWeighting
        Public Property Weighting As AttributeWeighting
            Get
                Return _Weighting
            End Get
            Set(value As AttributeWeighting)
                ' A Nothing current value always lets the assignment through, even of Nothing, so
                ' Y is recomputed. An equal value is ignored.
                If _Weighting Is Nothing OrElse Not _Weighting.Equals(value) Then
                    _Weighting = value
                    UpdateChartDataPoint()
                    ' Without attribute info, X and Label keep their previous values. Without a
                    ' back colour, the point keeps its earlier colour.
                    If _Weighting?.AttributeInfo IsNot Nothing Then
                        ChartDataPoint.X = _Weighting.AttributeInfo.AttributeNumber
                        ChartDataPoint.Label = _Weighting.AttributeInfo.Description
                        If _Weighting.AttributeInfo.BackColor.HasValue Then
                            ChartDataPoint.Color = _Weighting.AttributeInfo.BackColor.Value
                        End If
                    End If
                End If
            End Set
        End Property

        Private Sub _Weighting_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Weighting.PropertyChanged
            ' Only Weighting changes move the point. X, label and colour are not refreshed here.
            If e.PropertyName.Equals("Weighting") Then
                UpdateChartDataPoint()
            End If
        End Sub

        Public Property RuleSet As MyriadDatabaseCore6.Schedule.Rules.RuleSet

        Friend Sub UpdateChartDataPoint()
            With ChartDataPoint
                ' For example, StationRulesWeighting 3 gives Y = 3 whatever the weighting is. With
                ' no override and no weighting, Y is 0.
                If .StationRulesWeighting.HasValue Then
                    .Y = .StationRulesWeighting.Value
                Else
                    .Y = If(_Weighting Is Nothing, 0, _Weighting.Weighting)
                End If
            End With
        End Sub

    End Class

#End Region

End Class
End Namespace
