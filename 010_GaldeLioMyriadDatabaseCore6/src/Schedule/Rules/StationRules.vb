' Holds one station's rule configuration: a settings object plus song and link-segment
' dictionaries that map a category number to its RuleSet. Each setter replaces its value only when
' it differs, then calls the inherited NotifyPropertyChanged with the property name. GetRuleSet
' picks a dictionary by item type and looks up the category, returning Nothing instead of
' throwing.
Imports System.Collections.Generic
Imports GaldeLio.MyriadCore6

Namespace Schedule.Rules
Public Class StationRules
    Inherits StationRulesInformation

    Private _Settings As New StationRulesSettings

    ''' <summary>
    ''' Rules parameter that are specific to the given station/program
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Settings() As StationRulesSettings
        Get
            Return _Settings
        End Get
        Set(ByVal value As StationRulesSettings)
            ' The Nothing check runs first so Equals is never called on a missing object; a value
            ' that StationRulesSettings.Equals deems equal leaves the field unchanged and raises
            ' no notification.
            If _Settings Is Nothing OrElse (Not _Settings.Equals(value)) Then
                _Settings = value
                NotifyPropertyChanged("Settings")
            End If
        End Set
    End Property


    Private _SongCategoriesRuleSet As New Dictionary(Of Integer, RuleSet)


    ''' <summary>
    ''' Rules for each of the song category
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SongCategoriesRuleSet() As Dictionary(Of Integer, RuleSet)
        Get
            Return _SongCategoriesRuleSet
        End Get
        Set(ByVal value As Dictionary(Of Integer, RuleSet))
            ' Dictionary does not override Equals, so this compares references: reassigning the
            ' same instance is ignored, while a different dictionary with identical contents still
            ' replaces it and notifies.
            If _SongCategoriesRuleSet Is Nothing OrElse (Not _SongCategoriesRuleSet.Equals(value)) Then
                _SongCategoriesRuleSet = value
                NotifyPropertyChanged("SongCategoriesRuleSet")
            End If
        End Set
    End Property

    Private _LinkCategoriesRuleSet As New Dictionary(Of Integer, RuleSet)


    ''' <summary>
    ''' Rules for each of the link category
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LinkCategoriesRuleSet() As Dictionary(Of Integer, RuleSet)
        Get
            Return _LinkCategoriesRuleSet
        End Get
        Set(ByVal value As Dictionary(Of Integer, RuleSet))
            ' Same reference comparison; assigning Nothing is accepted, which GetRuleSet
            ' tolerates.
            If _LinkCategoriesRuleSet Is Nothing OrElse (Not _LinkCategoriesRuleSet.Equals(value)) Then
                _LinkCategoriesRuleSet = value
                NotifyPropertyChanged("LinkCategoriesRuleSet")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Other item types, a Nothing dictionary or an absent category all yield Nothing; e.g. Song
    ''' with category 4 returns the song entry under key 4 if present.
    ''' </summary>
    Public Function GetRuleSet(ByVal itemType As MyriadItemTypes, ByVal category As Integer) As RuleSet
        Select Case itemType
            Case MyriadItemTypes.LinkSegment
                If _LinkCategoriesRuleSet Is Nothing Then
                    Return Nothing
                Else
                    Dim rs As RuleSet = Nothing
                    ' TryGetValue avoids the KeyNotFoundException an indexer raises for an unknown
                    ' category.
                    If _LinkCategoriesRuleSet.TryGetValue(category, rs) Then
                        Return rs
                    Else
                        Return Nothing
                    End If
                End If
            Case MyriadItemTypes.Song
                If _SongCategoriesRuleSet Is Nothing Then
                    Return Nothing
                Else
                    Dim rs As RuleSet = Nothing
                    If _SongCategoriesRuleSet.TryGetValue(category, rs) Then
                        Return rs
                    Else
                        Return Nothing
                    End If
                End If

        End Select

        Return Nothing
    End Function

End Class
End Namespace
