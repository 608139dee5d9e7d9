Imports System.Runtime.CompilerServices
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard
Imports GaldeLio.MyriadDatabaseCore6.PromoOnly
Imports GaldeLio.MyriadMediaEngineCore6.UI.Decke
Imports Telerik.Windows.Controls.Wizard

Namespace MediaImportWizard

  ''' <summary>
  ''' Interaction logic for MediaImportWizardWindow.xaml
  ''' </summary>
  Partial Public Class MediaImportWizardWindow : Inherits Window

    Private Async Function RunImportAsync() As Task(Of IntegerResult)
      ' ToList passes a new list of the queued items, so later changes to ImportItems do not alter
      ' this run.
      Dim result = Await ViewModel.Importer.RunImportAsync(ViewModel.Importer.ImportItems.ToList, False)
      Return result
    End Function

    Public Enum ImportSourceTypeEnum As Integer
      ''' <summary>
      ''' Zero is the enum's default, so an unset ImportSourceTypeEnum reads as MediaFilesFromFS.
      ''' </summary>
      MediaFilesFromFS = 0
    End Enum
  End Class

End Namespace
