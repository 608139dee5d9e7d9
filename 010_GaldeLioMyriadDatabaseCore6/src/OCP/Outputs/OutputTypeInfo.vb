' Describes an output type for display: its label, tooltip, icon, availability and an optional
' .ini file that defines it. It also flattens that description into OutputTypeSummaryInfo for
' transport. The summary keeps only serialisable values: the ini filename becomes a bare
' reference, and the icon becomes a base64 PNG string. That string comes from a matching .ico
' beside the ini file when the lookup yields data, and otherwise from the in-memory image.
Imports System.IO
Imports System.Windows.Media
Imports GaldeLio.Common6

Namespace OCP.Outputs
    ''' <summary>
    ''' Contains combined information about an OCP output.
    ''' </summary>
    Public Class OutputTypeInfo
        Public Enum TypeInfoEnum
            BuiltIn
            Custom
        End Enum

        ''' <summary>
        ''' New instances count as BuiltIn until set to Custom.
        ''' </summary>
        Private _TypeInfoType As TypeInfoEnum = TypeInfoEnum.BuiltIn
        Public Property TypeInfoType As TypeInfoEnum
            Get
                Return _TypeInfoType
            End Get
            Set(value As TypeInfoEnum)
                _TypeInfoType = value
            End Set
        End Property

        ''' <summary>
        ''' Optional reference to .ini file that has defined that Output Type.
        ''' </summary>
        Private _IniFilename As String
        Public Property IniFilename As String
            Get
                Return _IniFilename
            End Get
            Set(value As String)
                _IniFilename = value
            End Set
        End Property

        Private _Icon As ImageSource
        Public Property Icon As ImageSource
            Get
                Return _Icon
            End Get
            Set(value As ImageSource)
                _Icon = value
            End Set
        End Property
        Private _Text As String
        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(value As String)
                _Text = value
            End Set
        End Property
        Private _InfoText As String
        Public Property InfoText As String
            Get
                Return _InfoText
            End Get
            Set(value As String)
                _InfoText = value
            End Set
        End Property

        Private _Type As OutputTypeEnum
        Public Property Type As OutputTypeEnum
            Get
                Return _Type
            End Get
            Set(value As OutputTypeEnum)
                _Type = value
            End Set
        End Property

        Private _IsAvailable As Boolean = True
        Public Property IsAvailable As Boolean
            Get
                Return _IsAvailable
            End Get
            Set(value As Boolean)
                _IsAvailable = value
            End Set
        End Property

        Private _IsBROutput As Boolean
        Public Property IsBROutput As Boolean
            Get
                Return _IsBROutput
            End Get
            Set(value As Boolean)
                _IsBROutput = value
            End Set
        End Property


        Public Sub New()

        End Sub


        ''' <summary>
        ''' The tooltip argument is stored as InfoText, and the licence flag becomes IsAvailable.
        ''' </summary>
        Public Sub New(type As OutputTypeEnum, icon As ImageSource, text As String, tooltip As String, isAvailableStandardLicense As Boolean)
            Me.Type = type
            Me.Icon = icon
            Me.Text = text
            Me.InfoText = tooltip
            Me.IsAvailable = isAvailableStandardLicense
        End Sub
    End Class

    Public Class OutputTypeSummaryInfo
        ''' <summary>
        ''' The Known Output Type (enum) of this output
        ''' </summary>
        Public OutputType As OutputTypeEnum

        ''' <summary>
        ''' Optional reference that will be used to find the specific settings file. For Standard types this will match the OutputType,
        ''' but Custom types will have different references to the same OutputType
        ''' </summary>
        Public OutputTypeReference As String

        Public Property Text As String
        Public Property InfoText As String
        Public IconBase64 As String
        ''' <summary>
        ''' True by default, which a summary built from a Nothing source keeps.
        ''' </summary>
        Public IsAvailable As Boolean = True
        Public IsBROutput As Boolean

        Public Sub New()
        End Sub

        Public Sub New(fromOutputTypeInfo As OutputTypeInfo)
            ' A Nothing source leaves every field at its default instead of throwing.
            If fromOutputTypeInfo Is Nothing Then Return

            With fromOutputTypeInfo
                Me.OutputType = .Type
                ' Example: an IniFilename ending in Custom.ini gives the reference Custom. With no
                ' ini file the reference is Nothing, since GetFileNameWithoutExtension returns
                ' Nothing for Nothing.
                Me.OutputTypeReference = Path.GetFileNameWithoutExtension(.IniFilename)
                Me.IsBROutput = .IsBROutput
                Me.IsAvailable = .IsAvailable
                Me.Text = .Text
                Me.InfoText = .InfoText
                If Not .IniFilename Is Nothing Then
                    ' The icon is looked up beside the ini file under the same base name; for
                    ' example, Custom.ini pairs with Custom.ico in the same folder.
                    Dim iconFilename As String = Path.Combine(Path.GetDirectoryName(.IniFilename), Path.GetFileNameWithoutExtension(.IniFilename) & ".ico")
                    Me.IconBase64 = GaldeLio.MyriadDatabaseCore6.OCP.OcpShared.GetIconAsPngBase64(iconFilename)
                End If

                ' VB treats an empty string as equal to Nothing here, so an empty result from the
                ' .ico lookup also falls back to the in-memory Icon.
                If Me.IconBase64 = Nothing AndAlso fromOutputTypeInfo.Icon IsNot Nothing Then Me.IconBase64 = GaldeLio.MyriadDatabaseCore6.OCP.OcpShared.GetIconImageSourceAsPngBase64(fromOutputTypeInfo.Icon)
            End With

        End Sub
    End Class

End Namespace
