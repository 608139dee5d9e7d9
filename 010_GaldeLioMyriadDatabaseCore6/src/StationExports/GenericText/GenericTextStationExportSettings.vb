Imports System.ComponentModel
Imports GaldeLio.MyriadCore6

Namespace StationExports.GenericText

    ''' <summary>
    ''' Export settings for a generic text file export
    ''' </summary>
    Public Class GenericTextStationExportSettings
        Inherits StationExportSettings

#Region "Constants"
        ''' <summary>
        ''' Name under which these settings are stored.
        ''' </summary>
        Public Const XML_FILE As String = "GenericTextSettings.xml"
#End Region

        ''' <summary>
        ''' Each member has a fixed number. FixedWidth and IxdeLinFixedWidth both produce
        ''' fixed-width lines, and MediaFieldOnly writes one media ID per line with no other fields.
        ''' </summary>
        Public Enum GenericTextTypeEnum
            <Description("Comma Separated (CSV)")> _
            Comma = 0
            <Description("Tab Delimited (TAB)")> _
            Tab = 1
            <Description("Pipe Separated (PIPE)")> _
            Pipe = 2
            <Description("Fixed Width (DLA)")> _
            FixedWidth = 3
            <Description("Generic List of Media Fields")> _
            MediaFieldOnly = 4
            <Description("IxdeLin Australia DLA")> _
            IxdeLinFixedWidth = 5
        End Enum

#Region "Private members"
        Private _GenericTextType As GenericTextTypeEnum
#End Region


#Region "Constructor"
        ''' <summary>
        ''' Only suitable for serialisation - should not be used
        ''' </summary>
        Public Sub New()
            ' Always registers as GenericText, so the base export type matches this settings
            ' class.
            MyBase.New(StationExportTypeEnum.GenericText)
        End Sub
#End Region

        ''' <summary>
        ''' Text format
        ''' </summary>
        <DisplayName("Text Format")>
        Public Property GenericTextType() As GenericTextTypeEnum
            Get
                Return _GenericTextType
            End Get
            Set(ByVal value As GenericTextTypeEnum)
                _GenericTextType = value
                NotifyPropertyChanged("GenericTextType")
            End Set
        End Property

    End Class

End Namespace
