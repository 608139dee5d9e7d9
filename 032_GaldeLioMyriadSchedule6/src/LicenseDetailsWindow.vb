Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Licensing6

''' <summary>
''' The licence details the main window's Help menu shows: the program, the kind of licence in
''' force, and what its features code stands for; a key may be entered, which the licence manager
''' checks and installs. The manager alone decides: this window passes nothing past it.
''' </summary>
Friend Class LicenseDetailsWindow
    Inherits Window

    Private ReadOnly _LicenseManager As LicenseManager
    Private ReadOnly _AppDetails As LicensedAppDetails
    Private ReadOnly _DetailsText As New TextBlock With {.Margin = New Thickness(12), .TextWrapping = TextWrapping.Wrap}

    Public Sub New(licenseManager As LicenseManager, appDetails As LicensedAppDetails)
        _LicenseManager = licenseManager
        _AppDetails = appDetails
        Title = "License Details"
        Width = 480
        SizeToContent = SizeToContent.Height
        WindowStartupLocation = WindowStartupLocation.CenterOwner

        Dim installButton As New Button With {.Content = "Enter License Key...", .Margin = New Thickness(4), .Padding = New Thickness(8, 2, 8, 2)}
        Dim closeButton As New Button With {.Content = "Close", .Margin = New Thickness(4), .Padding = New Thickness(8, 2, 8, 2), .IsCancel = True}
        AddHandler installButton.Click, Sub() InstallLicense()
        AddHandler closeButton.Click, Sub() Close()
        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(8)}
        buttons.Children.Add(installButton)
        buttons.Children.Add(closeButton)
        Dim panel As New StackPanel
        panel.Children.Add(_DetailsText)
        panel.Children.Add(buttons)
        Content = panel
        ShowDetails()
    End Sub

    Private Sub ShowDetails()
        Dim lines As New List(Of String)
        If _AppDetails IsNot Nothing Then lines.Add($"{_AppDetails.ApplicationTitle} ({_AppDetails.AppAssemblyName}, product {_AppDetails.AppProductId})")
        If _LicenseManager Is Nothing Then
            lines.Add(EnumDescription(LicenseTypeEnum.None))
        Else
            lines.Add(EnumDescription(_LicenseManager.LicenseType))
            If Not String.IsNullOrEmpty(_LicenseManager.FeaturesCode) AndAlso _LicenseManager.RequestFeaturesDelegate IsNot Nothing Then
                Dim e As New RequestFeaturesEventArgs(_LicenseManager.FeaturesCode, _LicenseManager.LicenseType)
                _LicenseManager.RequestFeaturesDelegate.Invoke(e)
                lines.Add(e.LicenseTypeInfo)
                If Not String.IsNullOrEmpty(e.Features) Then lines.Add(e.Features)
            End If
        End If
        _DetailsText.Text = String.Join(Environment.NewLine, lines)
    End Sub

    Private Sub InstallLicense()
        If _LicenseManager Is Nothing Then Return
        _LicenseManager.ShowLicensingWindow(Me)
        ShowDetails()
    End Sub

End Class
