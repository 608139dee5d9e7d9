Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Xml.Linq
Imports GaldeLio.MyriadDatabaseCore6

Namespace Hardware
''' <summary>
''' Represents a control assignment that executes a internal command
''' </summary>
''' <remarks></remarks>
Public Class CommandProcessorControl
    Inherits LineAssignmentBase

#Region " Private Variables "
    ''' <summary>
    ''' The command text to be executed
    ''' </summary>
    ''' <remarks></remarks>
    Private _CommandText As String = ""
    ''' <summary>
    ''' The command text to execute on a clear action
    ''' </summary>
    ''' <remarks></remarks>
    Private _ClearedCommandText As String = ""
    ''' <summary>
    ''' Does the command text has the old underscore syntax
    ''' </summary>
    ''' <remarks></remarks>
    Private _UseLegacyCommandFormat As Boolean = True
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
            Return HardwareManagerBase.LineAssignmentTypeEnum.CommandProcessorControl
        End Get
    End Property
    ''' <summary>
    ''' The xml representation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property Xml() As XElement
        Get
            ' These element names must match the ones the setter searches for. Renaming one makes
            ' saved settings load without that value.
            Dim xElement As New XElement(XName.Get("commandProcessorControl", ""))
            xElement.Add(ToXElementCData(Me.CommandText, XName.Get("commandText", "")))
            xElement.Add(ToXElementCData(Me.ClearedCommandText, XName.Get("clearedCommandText", "")))
            xElement.Add(ToXElement(Me.UseLegacyCommandFormat, XName.Get("useLegacyCommandFormat", "")))
            Return xElement
        End Get
        Set(ByVal value As XElement)
            ' Descendants searches at any depth and the first match wins. A missing element leaves
            ' the current value, so partial XML keeps the defaults or earlier values.
            Dim xElement = (From c In value.Descendants(XName.Get("commandText", ""))
                         Select c).FirstOrDefault
            If Not (xElement Is Nothing) Then
                Me.CommandText = xElement.Value
            End If
            xElement = (From c In value.Descendants(XName.Get("clearedCommandText", ""))
                             Select c).FirstOrDefault
            If Not (xElement Is Nothing) Then
                Me.ClearedCommandText = xElement.Value
            End If
            xElement = (From c In value.Descendants(XName.Get("useLegacyCommandFormat", ""))
                             Select c).FirstOrDefault
            If Not (xElement Is Nothing) Then
                ' This runs last, so if CBool throws on text it cannot convert, both command texts
                ' have already been applied.
                Me.UseLegacyCommandFormat = CBool(xElement.Value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The command text
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CommandText() As String
        Get
            Return _CommandText
        End Get
        Set(ByVal value As String)
            ' A Nothing field is always replaced and notified, even when value is also Nothing,
            ' because Equals cannot be called on Nothing. Equals here is ordinal and
            ' case-sensitive.
            If _CommandText Is Nothing OrElse Not _CommandText.Equals(value) Then
                _CommandText = value
                NotifyPropertyChanged("CommandText")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The command text to execute on a clear action
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ClearedCommandText() As String
        Get
            Return _ClearedCommandText
        End Get
        Set(ByVal value As String)
            If _ClearedCommandText Is Nothing OrElse Not _ClearedCommandText.Equals(value) Then
                _ClearedCommandText = value
                NotifyPropertyChanged("ClearedCommandText")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Does the command text has the old underscore syntax
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseLegacyCommandFormat() As Boolean
        Get
            Return _UseLegacyCommandFormat
        End Get
        Set(ByVal value As Boolean)
            If Not _UseLegacyCommandFormat.Equals(value) Then
                _UseLegacyCommandFormat = value
                NotifyPropertyChanged("UseLegacyCommandFormat")
            End If
        End Set
    End Property
#End Region

#Region " Public Functions "
    ''' <summary>
    ''' Returns true if the assignment is the same as this one
    ''' </summary>
    ''' <param name="assignment"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean
        ' The kind check must come first so the DirectCast cannot fail. assignment must not be
        ' Nothing, since its AssignmentType is read straight away.
        If assignment.AssignmentType <> Me.AssignmentType Then Return False
        Dim commandAssignment = DirectCast(assignment, CommandProcessorControl)
        If Not (commandAssignment.CommandText.Equals(Me.CommandText)) Then Return False
        If Not (commandAssignment.ClearedCommandText.Equals(Me.ClearedCommandText)) Then Return False
        If Not (commandAssignment.UseLegacyCommandFormat.Equals(Me.UseLegacyCommandFormat)) Then Return False
        commandAssignment = Nothing
        Return True
    End Function
#End Region

#Region " New "
    ''' <summary>
    ''' Creates a new instance of the class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Creates a new instance of the class with the specified command text
    ''' </summary>
    ''' <param name="commandText"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal commandText As String)
        MyBase.New()
        ' This goes through the setter, so PropertyChanged is raised during construction, before
        ' anyone can have subscribed.
        Me.CommandText = commandText
    End Sub
    ''' <summary>
    ''' Creates a new instance of the class with the specified command text and cleared command text
    ''' </summary>
    ''' <param name="commandText"></param>
    ''' <param name="clearedCommandText"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal commandText As String, ByVal clearedCommandText As String)
        MyBase.New()
        Me.CommandText = commandText
        Me.ClearedCommandText = clearedCommandText
    End Sub

#End Region

#Region " To String "

    ''' <summary>
    ''' returns a string that is a description of the assignment
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' VB string comparison treats Nothing as an empty string, so both Nothing and "" take the
        ' single-command description.
        If Me.ClearedCommandText > "" Then
            Return String.Format(My.Resources.PlayoutStringResources.ExecuteCommand0Slash1Text, ParseLine(Me.CommandText, 0, vbCr, 0, True, True), ParseLine(Me.ClearedCommandText, 0, vbCr, 0, True, True))
        Else
            Return String.Format(My.Resources.PlayoutStringResources.ExecuteCommand0Text, ParseLine(Me.CommandText, 0, vbCr, 0, True, True))
        End If
    End Function

#End Region

#Region " Valida "
    ''' <summary>
    ''' Is the assignment valid
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            ' Or evaluates both sides. Non-whitespace content in either text makes the assignment
            ' valid, so a clear-only command passes.
            Return Not String.IsNullOrWhiteSpace(Me.CommandText) Or Not String.IsNullOrWhiteSpace(Me.ClearedCommandText)
        End Get
    End Property
#End Region

#Region " HasClear "
    ''' <summary>
    ''' Does the assignment hav a clear action
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property HasClearAction() As Boolean
        Get
            ' Always True, because the field is never reassigned. It does not depend on whether
            ' ClearedCommandText is empty.
            HasClearAction = _HasClearAction
        End Get
    End Property
    ''' <summary>
    ''' Initialised at construction, so it is set before HasClearAction can be read.
    ''' </summary>
    Private _HasClearAction As Boolean = True
#End Region

End Class
End Namespace
