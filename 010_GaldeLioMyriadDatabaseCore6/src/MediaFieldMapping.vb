' Describes one media field by internal name, display name and data type, with each data type
' carrying a readable label in its Description attribute.
Imports System.ComponentModel

Public Class MediaFieldMapping

    Enum DataTypeEnum
        <Description("Text")>
        [String]
        <Description("Multi-Line Text")>
        MultilineString
        ''' <summary>
        ''' The label differs from the member name here: Number shows as "Integer" and Float as
        ''' "Number".
        ''' </summary>
        <Description("Integer")>
        Number
        <Description("Number")>
        [Float]
        <Description("Date/Time")>
        [DateTime]
    End Enum

    Public Overloads Property DisplayName As String

    Public Overloads Property Name As String

    Public Overloads Property DataType As DataTypeEnum

    ''' <summary>
    ''' Stores the arguments as given, without validation.
    ''' </summary>
    Public Sub New(name As String, displayName As String, dataType As DataTypeEnum)
        Me.Name = name
        Me.DisplayName = displayName
        Me.DataType = dataType
    End Sub

End Class
