Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.Xml.Linq

Namespace Hardware
''' <summary>
''' Base Line Assignment type
''' </summary>
''' <remarks></remarks>
Public MustInherit Class LineAssignmentBase
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Implements the notify property changed interface event
    ''' </summary>
    ''' <remarks></remarks>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Macic function used to notiy of changes to properties
    ''' </summary>
    ''' <param name="propName"></param>
    ''' <remarks></remarks>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        ' Raising with no subscribers does nothing. The name is passed through unchanged, so
        ' callers must give the exact property name or bound views will not refresh.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' The assignment kind
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride ReadOnly Property AssignmentType As HardwareManagerBase.LineAssignmentTypeEnum
    ''' <summary>
    ''' Returns true if the assignment is the same as this one
    ''' </summary>
    ''' <param name="assignment"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean

    ''' <summary>
    ''' The xml representation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Property Xml() As XElement
    ''' <summary>
    ''' returns a string that is a description of the assignment
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Overrides Function ToString() As String
    ''' <summary>
    ''' Is the assignment valid
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride ReadOnly Property IsValid() As Boolean
    ''' <summary>
    ''' Does the assignment hav a clear action
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property HasClearAction() As Boolean
        Get
            ' Default for assignments with no clear action. CommandProcessorControl always returns
            ' True, and MediaItemControl returns True only for PreviewMode.
            Return False
        End Get
    End Property
End Class
End Namespace
