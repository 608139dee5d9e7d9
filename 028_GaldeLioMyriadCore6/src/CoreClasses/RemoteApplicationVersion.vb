' Describes version data exchanged through data contract serialization. Versions are kept as
' strings, and helper functions parse them into Version objects. A simple header and reference
' pair sits alongside. DataMember names give camelCase wire names and a fixed member order, and
' the three version strings are marked required.
Imports System.Runtime.Serialization

Namespace CoreClasses


    <DataContract()>
    Public Class RemoteApplicationVersion
        <DataMember(Name:="assemblyVersion", EmitDefaultValue:=True, Order:=0, IsRequired:=True)>
        Public Property AssemblyVersion As String
        ''' <summary>
        ''' Parses AssemblyVersion. TryParse overwrites the preset result, so a missing or
        ''' unparsable string yields Nothing, while "1.2.3" gives Version 1.2.3.
        ''' </summary>
        Public Function GetAssemblyVersion() As Version
            Dim result As Version = New Version
            Version.TryParse(AssemblyVersion, result)
            Return result
        End Function
        <DataMember(Name:="fileVersion", EmitDefaultValue:=True, Order:=1, IsRequired:=True)>
        Public Property FileVersion As String
        ''' <summary>
        ''' Same parse as GetAssemblyVersion, applied to FileVersion.
        ''' </summary>
        Public Function GetFileVersion() As Version
            Dim result As Version = New Version
            Version.TryParse(FileVersion, result)
            Return result
        End Function
        <DataMember(Name:="informationVersion", EmitDefaultValue:=True, Order:=2, IsRequired:=True)>
        Public Property InformationVersion As String

        <DataMember(Name:="applicationType", EmitDefaultValue:=True, Order:=3)>
        Public Property ApplicationType As ApplicationTypeEnum
        <DataMember(Name:="isCloudBased", EmitDefaultValue:=True, Order:=4)>
        Public Property IsCloudBased As Boolean


        Public Enum ApplicationTypeEnum
            RES = 0
            RESDaemon = 1
        End Enum

    End Class

    '###################################################

    Public Class HeaderWithReference

        ''' <summary>
        ''' the header text to display with reference
        ''' </summary>
        Public Property Header As String
        ''' <summary>
        ''' the reference code
        ''' </summary>
        Public Property Reference As String

        ''' <summary>
        ''' The empty constructor leaves both properties Nothing for later assignment.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(header As String, reference As String)
            Me.Header = header
            Me.Reference = reference
        End Sub

    End Class

End Namespace
