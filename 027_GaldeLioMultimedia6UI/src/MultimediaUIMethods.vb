Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6

''' <summary>
''' General UI methods
''' </summary>
Public Module MultimediaUIMethods

    ''' <summary>
    ''' Show the ChooseAudioFormat window to let the user choose an AudioFormat object
    ''' and return the result 
    ''' </summary>
    ''' <param name="format">The current AudioFormat of the object which is displayed in the
    ''' window, and will be changed to the user's selection after a successful dialog display.</param>
    ''' <param name="allowedFormatTypes">The format types that are allowed to be chosen.</param>
    ''' <param name="flags">Flags specifying which sections of the window are shown.</param>
    ''' <returns>True if successful and the <paramref name="format"/> is updated with the user's
    ''' choice; False if the dialog is cancelled by the user, and <paramref name="format"/>
    ''' remains unchanged.</returns>
    ''' <remarks>Wrapper for the other <see cref="ShowFormatChooser"/> function that does not
    ''' centre the window over an element.</remarks>
    Public Function ShowFormatChooser(ByVal format As AudioFormat, _
                                      Optional ByVal allowedFormatTypes As AudioFormat.FormatTypeEnum = AudioFormat.FormatTypeEnum.All, _
                                      Optional ByVal flags As AudioFormat.FormatChooserSectionEnum = AudioFormat.FormatChooserSectionEnum.FF_ALL) As Boolean
        ' Nothing as the element is handed on unchanged to the centring overload.
        Return ShowFormatChooser(format, Nothing, allowedFormatTypes, flags)
    End Function
    ''' <summary>
    ''' Show the ChooseAudioFormat window to let the user choose an AudioFormat object
    ''' and return the result 
    ''' </summary>
    ''' <param name="format">The current AudioFormat of the object which is displayed in the
    ''' window, and will be changed to the user's selection after a successful dialog display.</param>
    ''' <param name="centerOverElement">GUI element (e.g. a Window) 
    ''' over which to centre the window.</param>
    ''' <param name="allowedFormatTypes">The format types that are allowed to be chosen.</param>
    ''' <param name="flags">Flags specifying which sections of the window are shown.</param>
    ''' <returns>True if successful and the <paramref name="format"/> is updated with the user's
    ''' choice; False if the dialog is cancelled by the user, and <paramref name="format"/>
    ''' remains unchanged.</returns>
    Public Function ShowFormatChooser(ByVal format As AudioFormat, _
                                      ByVal centerOverElement As FrameworkElement, _
                                      Optional ByVal allowedFormatTypes As AudioFormat.FormatTypeEnum = AudioFormat.FormatTypeEnum.All, _
                                      Optional ByVal flags As AudioFormat.FormatChooserSectionEnum = AudioFormat.FormatChooserSectionEnum.FF_ALL) As Boolean
        ' Both flag values are logged in hex, e.g. 255 logs as &HFF.
        ___BRDebug.EnterMethod("AllowedFormatTypes: &H" & Hex(allowedFormatTypes) & ", &H" & Hex(flags))
        Dim result As Boolean
        Dim win = New ChooseAudioFormatWindow
        With win
            .SetAllowedFormatTypes(allowedFormatTypes)
            ' The dialog is only preloaded with format when every bit of its FormatType is among
            ' the allowed types. Otherwise the window's AudioFormat is left as the window set it.
            If (allowedFormatTypes And format.FormatType) = format.FormatType Then
                .AudioFormat = format
            End If

            .SetSectionFlags(flags)
            ' The centerer wraps only the modal call, so it is disposed as soon as ShowDialog
            ' returns.
            Using New HelperWpf.WindowCenterer(win, centerOverElement)
                .ShowDialog()

                ' DialogResult is a nullable Boolean. Only True counts, so a window closed with
                ' Nothing also returns False and leaves format untouched.
                If .DialogResult = True Then
                    ' format is updated in place through CopyFrom, so the caller's own reference
                    ' sees the choice.
                    format.CopyFrom(.AudioFormat)
                    result = True
                Else
                    result = False
                End If

            End Using
            .Close()
        End With
        win = Nothing
        ___BRDebug.ExitMethod()
        Return result
    End Function

End Module

Public Class MultimediaUIShared
    ''' <summary>
    ''' A Nothing config is ignored. The core layer is configured first, and the Info entry is
    ''' written only after InitDebug has run.
    ''' </summary>
    Public Shared Sub SetDebugMode(ByVal config As DebugConfig)
        If config Is Nothing Then Return
        Call MultimediaCoreShared.SetDebugMode(config)
        Call ___BRDebug.InitDebug(config, True)
        ___BRDebug.Append("MultimediaUI Initialised", DebugMode.Info, DebugIndent.None)
    End Sub
End Class
