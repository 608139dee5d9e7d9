Imports GaldeLio.MyriadPlayoutCore6.Hardware
Namespace Hardware
''' <summary>
''' Line with no function. It carries no data, so any two instances count as the same.
''' </summary>
Public Class NotAssigned
    Inherits LineAssignmentBase

#Region " Public Properties "
    Public Overrides ReadOnly Property AssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.NotAssigned
        End Get
    End Property

    Public Overrides Property Xml() As System.Xml.Linq.XElement
        Get
            ' There are no data, but we need a node that can be serialised!
            Dim el As New XElement(XName.Get("notAssigned"))
            ' Empty text content makes the element serialise with a full end tag,
            ' <notAssigned></notAssigned>, rather than as self-closing.
            el.Add("")
            Return el
        End Get
        Set(ByVal value As System.Xml.Linq.XElement)
            ' There are no data!
        End Set
    End Property

#End Region

#Region " Public Methods "
    Public Overrides Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean

        'Do the assignments have the same type?
        If assignment.AssignmentType <> AssignmentType Then
            Return False
        Else
            'As soon as they are the same type, they are the same.
            Return True
        End If

    End Function

    Public Overrides Function ToString() As String

        Return My.Resources.PlayoutStringResources.NotAssignedText

    End Function

    Public Overrides ReadOnly Property IsValid As Boolean
        Get
            ' There are no data that could be out of range.
            Return True
        End Get
    End Property

#End Region

End Class
End Namespace
