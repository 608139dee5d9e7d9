Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Xml.Linq
Imports GaldeLio.MyriadDatabaseCore6

Namespace Hardware
''' <summary>
''' Represents a control assignment that opens a layout
''' </summary>
''' <remarks></remarks>
Public Class LayoutControl
    Inherits LineAssignmentBase

#Region " Private Variables "

    ''' <summary>
    ''' The index of the layout to lunch
    ''' </summary>
    ''' <remarks></remarks>
    Private _LayoutIndex As Integer = 1

#End Region

#Region " Public Properties "
    ''' <summary>
    ''' The assignment type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property AssignmentType As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.LayoutControl
        End Get
    End Property
    ''' <summary>
    ''' The index of the layout to lunch
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LayoutIndex() As Integer
        Get
            Return _LayoutIndex
        End Get
        Set(ByVal value As Integer)
            ' Equal values are skipped so listeners are only told about real changes.
            If Not _LayoutIndex.Equals(value) Then
                _LayoutIndex = value
                NotifyPropertyChanged("LayoutIndex")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The xml representation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property Xml() As XElement
        Get
            Dim xElement As New XElement(XName.Get("layoutControl", ""))
            ' Stored as decimal text, which the setter parses back with CInt.
            xElement.Add(New XElement(XName.Get("layoutIndex", ""), Me.LayoutIndex))
            Return xElement
        End Get
        Set(ByVal value As XElement)
            Dim xElement = (From c In value.Descendants(XName.Get("layoutIndex", ""))
                           Select c).FirstOrDefault
            If Not (xElement Is Nothing) Then
                ' The text is converted twice. Non-numeric text throws. Values of 0 or below leave
                ' LayoutIndex unchanged, so "-1" on a new instance keeps 1.
                If CInt(xElement.Value) > 0 Then Me.LayoutIndex = CInt(xElement.Value)
            End If
        End Set
    End Property
#End Region

#Region " IsSame "
    ''' <summary>
    ''' Returns true if the assignment is the same as this one
    ''' </summary>
    ''' <param name="assignment"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean
        If assignment.AssignmentType <> Me.AssignmentType Then Return False
        Dim layoutAssignment = DirectCast(assignment, LayoutControl)
        ' The DirectCast cannot fail only because the kind check above has already passed.
        Return layoutAssignment.LayoutIndex = Me.LayoutIndex
    End Function
#End Region

#Region " ToString "
    ''' <summary>
    ''' Outputs the string
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' The index is shown exactly as stored, with no offset applied.
        Return String.Format(My.Resources.PlayoutStringResources.OpenLayout0Text, Me.LayoutIndex)
    End Function
#End Region

#Region " Is Valid "
    ''' <summary>
    ''' Is the assignment valid
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            ' Only a positive index is required. Whether that layout exists is not checked here.
            Return Me.LayoutIndex > 0 'valid of index is within range
        End Get
    End Property
#End Region

End Class
End Namespace
