Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Xml.Linq
Imports GaldeLio.MyriadDatabaseCore6

Namespace Hardware
''' <summary>
''' Represents a control assignment that launched a favourite
''' </summary>
''' <remarks></remarks>
Public Class FavouriteControl
    Inherits LineAssignmentBase

#Region " Private Variables "

    ''' <summary>
    ''' The index of the favourite to lunch
    ''' </summary>
    ''' <remarks></remarks>
    Private _FavouriteIndex As Integer = 1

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
            Return HardwareManagerBase.LineAssignmentTypeEnum.FavouriteControl
        End Get
    End Property
    ''' <summary>
    ''' The index of the favourite to lunch
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FavouriteIndex() As Integer
        Get
            Return _FavouriteIndex
        End Get
        Set(ByVal value As Integer)
            ' Notifies only on an actual change. Setting the same index raises nothing.
            If Not _FavouriteIndex.Equals(value) Then
                _FavouriteIndex = value
                NotifyPropertyChanged("FavouriteIndex")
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
            Dim xElement As New XElement(XName.Get("favouriteControl", ""))
            ' The integer is written as plain decimal text, which the setter reads back with CInt.
            xElement.Add(New XElement(XName.Get("favouriteIndex", ""), Me.FavouriteIndex))
            Return xElement
        End Get
        Set(ByVal value As XElement)
            Dim xElement = (From c In value.Descendants(XName.Get("favouriteIndex", ""))
                           Select c).FirstOrDefault
            If Not (xElement Is Nothing) Then
                ' CInt throws on non-numeric text and rounds halves to even, so "2.5" becomes 2.
                ' Zero or negative values are ignored and the current index stays, so "0" keeps
                ' the default 1.
                If CInt(xElement.Value) > 0 Then Me.FavouriteIndex = CInt(xElement.Value)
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
        Dim FavouriteAssignment = DirectCast(assignment, FavouriteControl)
        ' Only the index is compared, as it is the only state.
        Return FavouriteAssignment.FavouriteIndex = Me.FavouriteIndex
    End Function
#End Region

#Region " ToString "
    ''' <summary>
    ''' Outputs the string
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return String.Format(MyriadDatabaseCore6.My.Resources.FavouritesResources.PlayFavourite0Text, Me.FavouriteIndex)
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
            ' Only the lower bound is checked. An index beyond the favourites that exist still
            ' counts as valid here.
            Return Me.FavouriteIndex > 0 'valid of index is within range
        End Get
    End Property
#End Region

End Class
End Namespace
