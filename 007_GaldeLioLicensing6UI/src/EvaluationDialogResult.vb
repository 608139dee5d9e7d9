''' <summary>
''' The button the user chose in the <see cref="EvaluationDialog"/>. Callers name the same three
''' choices in different words, so each value carries every name they use.
''' </summary>
Public Enum EvaluationDialogResult
    [Exit] = 0
    Cancel = 0
    Quit = 0
    [Continue] = 1
    ShowTool = 1
    Evaluation = 1
    Evaluate = 1
    InstallLicense = 2
    RequestLicense = 2
    ShowLicensingDialog = 2
End Enum
