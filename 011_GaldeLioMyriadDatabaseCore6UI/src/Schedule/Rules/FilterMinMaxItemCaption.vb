' Forwards both constructors to FilterItemCaption unchanged and adds no members, so the rules
' tree's goals and min/max caption nodes have a class of their own.
Imports GaldeLio.Common6.UI

Namespace Schedule.Rules

  Partial Public Class StationRulesWindow

    Public Class FilterMinMaxItemCaption
      Inherits FilterItemCaption

      Public Sub New(caption As String,
                     integerTag As Integer)
        MyBase.New(caption, integerTag)
      End Sub

      Public Sub New(caption As String,
                     integerTag As Integer,
                     tag As Object)
        MyBase.New(caption, integerTag, tag)
      End Sub

    End Class

  End Class

End Namespace
