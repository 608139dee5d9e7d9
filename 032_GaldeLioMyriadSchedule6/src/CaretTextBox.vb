''' <summary>
''' A text box that moves its caret with Ctrl+Home and Ctrl+End; the program's keyboard shortcuts
''' leave those keys to it as they do to any TextBox.
''' </summary>
Public Class CaretTextBox
    Inherits TextBox
End Class
