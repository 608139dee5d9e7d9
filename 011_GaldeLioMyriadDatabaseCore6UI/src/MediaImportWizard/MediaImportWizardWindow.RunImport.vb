' Runs the wizard's import over the importer's current items and sorts each item into a source
' type, taken from its list file's extension. Items with no list file, or with an extension that
' is not recognised, count as loose media files.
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

    ''' <summary>
    ''' ToList hands the importer a copy of the item collection taken at the moment of the call.
    ''' </summary>
    Private Async Function RunImportAsync() As Task(Of IntegerResult)
      Return Await ViewModel.Importer.RunImportAsync(ViewModel.Importer.ImportItems.ToList, False)
    End Function

    ''' <summary>
    ''' Csv through Txt are numbered 1 to 5 in order, so reordering the members changes their
    ''' integer values.
    ''' </summary>
    Public Enum ImportSourceTypeEnum As Integer
      MediaFilesFromFS = 0
      Csv
      Tsv
      Xls
      Xlsx
      Txt
    End Enum
  End Class

  Public Module MediaImportItemViewModelExtensions

    ''' <summary>
    ''' Where the item came from: the kind of list file it was read from (by the file's
    ''' extension), else a media file on its own.
    ''' </summary>
    <Extension>
    Public Function SourceType(item As MediaImportItemViewModel) As MediaImportWizardWindow.ImportSourceTypeEnum
      ' A null ListFile falls through to Case Else. ToLowerInvariant makes "Tracks.XLSX" match
      ' ".xlsx" and return Xlsx.
      Select Case IO.Path.GetExtension(If(item.ListFile, "")).ToLowerInvariant
        Case ".csv" : Return MediaImportWizardWindow.ImportSourceTypeEnum.Csv
        Case ".tsv" : Return MediaImportWizardWindow.ImportSourceTypeEnum.Tsv
        Case ".xls" : Return MediaImportWizardWindow.ImportSourceTypeEnum.Xls
        Case ".xlsx" : Return MediaImportWizardWindow.ImportSourceTypeEnum.Xlsx
        Case ".txt" : Return MediaImportWizardWindow.ImportSourceTypeEnum.Txt
        Case Else : Return MediaImportWizardWindow.ImportSourceTypeEnum.MediaFilesFromFS
      End Select
    End Function

  End Module

End Namespace
