''' <summary>
''' Plain data holders: XmlMemberInfo stores one member's names, summaries, parameter details and
''' type, while ScriptObjectInfo pairs a name with a System.Type, an object-or-type marker and a
''' framework flag.
''' </summary>
<DebuggerDisplay("{FullName}")> Public Class XmlMemberInfo

    Public Sub New()
    End Sub

    Public Property Name As String
    Public Property FullName As String

    Public Property Summary As String
    ''' <summary>
    ''' Each Lazy creates its empty list only when Value is first read, so members never queried
    ''' allocate no list.
    ''' </summary>
    Public Property ParamsSummaries As New Lazy(Of List(Of XmlParamInfo))
    Public Property InputParamsTypeNames As New Lazy(Of List(Of String))
    Public Property ReturnValueSummary As String

    Public Property MemberInfoType As XmlMemberInfoTypeEnum
    Public Property MemberType As System.Type

End Class

<DebuggerDisplay("{Name}")> Class ScriptObjectInfo

    Public Enum ScriptItemTypeEnum
        [Object] = 0
        Type = 1
    End Enum

    Public Sub New(name As String, itsType As System.Type, itemType As ScriptItemTypeEnum, isFramework As Boolean)
        Me.Name = name
        Me.ObjectOrEnumType = itsType
        Me.ItemType = itemType
        Me.IsFramework = isFramework
    End Sub


    Public Property Name As String

    ''' <summary>
    ''' Holds a type whether ItemType says Object or Type.
    ''' </summary>
    Public Property ObjectOrEnumType As System.Type

    Public Property ItemType As ScriptItemTypeEnum

    Public Property IsFramework As Boolean

End Class
