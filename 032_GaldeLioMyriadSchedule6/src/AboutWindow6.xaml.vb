' Shows a modal About dialog whose text blocks are filled from the application's assembly metadata
' when it loads. The shared command creates the window for a given owner, waits on ShowDialog and
' then closes it. On load the window picks a title, combines the informational and file versions,
' decodes a build time from the file version, and looks for a license file beside the executable.
' That path is kept in a field so the license hyperlink can open it later.
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports System.IO
Imports System.Reflection
Imports Telerik.Windows.Controls
Imports System.ComponentModel
Imports Prism.Commands
Imports GaldeLio.MyriadSchedule6.My.Resources

Friend Class AboutWindow

    ''' <summary>
    ''' Created with this window and told about the OK click and hyperlink clicks.
    ''' </summary>
    Private ReadOnly _WindowWatcher As New WindowWatcher(Me)

    ''' <summary>
    ''' Set in the Loaded handler and read by the hyperlink handler, so it is empty until the window
    ''' has loaded.
    ''' </summary>
    Private _AdditionalLicenseTextFilename As String

#Region "Methods"

    Private Sub OkButton_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles OkButton.Click
        _WindowWatcher.UserClickedOk()
        ' Setting DialogResult closes the modal window and makes ShowDialog in ExecuteDisplay
        ' return True.
        Me.DialogResult = True
    End Sub

    Public Function GetInformationalVersion(myAssembly As Assembly) As String
        ' ProductVersion is read from the assembly file's version resource.
        Return FileVersionInfo.GetVersionInfo(myAssembly.Location).ProductVersion
    End Function

    Private Sub AboutWindow_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Dim infoVersion As String
        Dim fileVersion As String

        ' 1. Get the string for the window title
        Dim appInfoTitle As String = ""
        If My.Application.Info.Title <> "" Then
            appInfoTitle = My.Application.Info.Title
        Else
            appInfoTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        ' 1. Set the window title
        Me.Title = String.Format(GeneralResources.About0Text, appInfoTitle)

        ' 1. Set the product name
        productnameTextBlock.Text = My.Application.Info.ProductName

        ' 1. Set the version information
        Dim myFileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        fileVersion = myFileVersionInfo.FileVersion
        infoVersion = GetInformationalVersion(System.Windows.Application.ResourceAssembly)
        ' VB string comparison treats Nothing as an empty string, so a missing or empty product
        ' version falls back to the assembly version.
        If infoVersion <= "" Then
            infoVersion = My.Application.Info.Version.ToString
        End If

        versionTextBlock.Text = String.Format(GeneralResources.Version0V1Text, infoVersion, fileVersion)

        ' 1. Calculate Build Number from: https://en.wikipedia.org/wiki/Software_versioning
        If myFileVersionInfo.FileBuildPart > 17000 Then
            ' The build part is thousands as years after 2000 and the remainder as day of year;
            ' build parts of 17000 or less are not decoded and clear the text.
            Dim fileBuildPart As Integer = myFileVersionInfo.FileBuildPart
            Dim filePrivatePart As Integer = myFileVersionInfo.FilePrivatePart
            Try
                Dim buildBaseDate As New DateTime(2000 + (fileBuildPart \ 1000), 1, 1)
                Dim buildDate As DateTime = buildBaseDate.AddDays(fileBuildPart Mod 1000)
                buildDate = buildDate.AddDays(-1)
                ' The private part is hours times 100 plus minutes, so 1435 adds 14 hours and 35
                ' minutes.
                buildDate = buildDate.AddHours(filePrivatePart \ 100)
                buildDate = buildDate.AddMinutes(filePrivatePart Mod 100)
                builtTextBlock.Text = String.Format(GeneralResources.Built0Text, buildDate.ToString)
            Catch ex As Exception

            End Try
        Else
            builtTextBlock.Text = ""
        End If

        ' 1. Copyright and company info
        copyrightTextBlock.Text = My.Application.Info.Copyright
        companyTextBlock.Text = My.Application.Info.CompanyName

        ' 1. Set the application descriptin
        descriptionTextBlock.Text = My.Application.Info.Description

        ' 1. Register the additional license info
        _AdditionalLicenseTextFilename = Path.Combine(My.Application.Info.DirectoryPath, "License.txt")
        ' The hyperlink appears only when License.txt exists in the application directory.
        AdditionaLicenseTextBlock.Visibility = If(File.Exists(_AdditionalLicenseTextFilename), Windows.Visibility.Visible, Windows.Visibility.Collapsed)

    End Sub

    ''' <summary>
    ''' Shared, so XAML can bind to it and pass the owner window as the command parameter.
    ''' </summary>
    Public Shared Property DisplayCommand As New DelegateCommand(Of Windows.Window)(AddressOf ExecuteDisplay)

    Public Shared Sub ExecuteDisplay(ByVal owner As Windows.Window)
        Dim window As New AboutWindow With {.Owner = owner}
        window.ShowDialog()
        window.Close()
    End Sub

    Private Sub LicenseHyperLink_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles LicenseHyperLink.Click
        _WindowWatcher.TrackEvent("LicenseHyperLink")
        Try
            ' Opens the file with its associated program; a failure is swallowed and the dialog
            ' stays open.
            Process.Start(_AdditionalLicenseTextFilename)
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
