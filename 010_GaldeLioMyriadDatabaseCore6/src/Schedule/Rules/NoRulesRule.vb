' A rule that carries no settings: the parameterless constructor fixes its number to NoRules, its
' summary is empty, it stores nothing, and a copy is simply a new instance.
Imports System.Runtime.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace Schedule.Rules

    <DataContract()> _
    Public Class NoRulesRule
        Inherits RuleBase

        Private _RuleNumber As RuleNumberEnum

        Public Sub New()
            'Required for serialization
            RuleNumber = RuleNumberEnum.NoRules
        End Sub

        Public Overrides ReadOnly Property RuleName As String
            Get
                ' The display name is the description attached to the current rule number, so it
                ' follows RuleNumber if that is changed after construction.
                Return EnumFunctions.EnumDescription(Me.RuleNumber)
            End Get
        End Property

        'Rule Details for use 
        Public Overrides Property RuleNumber() As RuleNumberEnum
            Get
                Return _RuleNumber
            End Get
            Set(ByVal value As RuleNumberEnum)
                _RuleNumber = value
            End Set
        End Property
        Public Overrides ReadOnly Property Summary() As String
            Get
                Return ""
            End Get
        End Property


        'Serialisation
        Public Overrides Sub SetSettings(ByVal value As String)
        End Sub

        Public Overrides Function GetSettings() As String
            Return Nothing
        End Function

        Public Overrides Function GetCopy() As RuleBase
            Dim result As New NoRulesRule
            ' Settings round-trip as Nothing and SetSettings ignores its input, so the copy is
            ' just a new instance whose RuleNumber is NoRules from the constructor, even if this
            ' rule's number was changed.
            result.SetSettings(Me.GetSettings)
            Return result
        End Function

    End Class

End Namespace
