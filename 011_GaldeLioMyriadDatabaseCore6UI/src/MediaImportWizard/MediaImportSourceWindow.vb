' Stand-in: the window that reads media metadata from another scheduler's database (Music 1,
' IxdeLin, RCS Selector v15) into the import list. The media tables of those databases are not in
' this tree, so the window says so and adds nothing to the list.
Imports System.Windows
Imports System.Windows.Controls

Namespace MediaImportWizard

    Public Class MediaImportSourceWindow
        Inherits Window

        Public ReadOnly Property ViewModel As MediaImporterViewModel
        Public ReadOnly Property SourceType As MediaImportWizardSourceTypeEnum

        Public Sub New(viewModel As MediaImporterViewModel, sourceType As MediaImportWizardSourceTypeEnum)
            _ViewModel = viewModel
            _SourceType = sourceType
            Title = EnumDescription(sourceType)
            SizeToContent = SizeToContent.WidthAndHeight
            ResizeMode = ResizeMode.NoResize
            WindowStartupLocation = WindowStartupLocation.CenterOwner

            Dim panel As New StackPanel With {.Margin = New Thickness(12)}
            panel.Children.Add(New TextBlock With {
                .Text = $"Reading {EnumDescription(sourceType)} is not available in this version, so nothing was added to the import list.",
                .TextWrapping = TextWrapping.Wrap,
                .MaxWidth = 400})
            ' IsCancel closes the dialog.
            panel.Children.Add(New Button With {.Content = "Close", .IsCancel = True, .IsDefault = True, .MinWidth = 80,
                                                .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(0, 12, 0, 0)})
            Content = panel
        End Sub

    End Class

End Namespace
