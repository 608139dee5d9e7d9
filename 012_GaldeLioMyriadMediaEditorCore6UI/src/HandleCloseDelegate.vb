''' <summary>
''' Called by <see cref="SmoothEditWindow"/> as it closes, so its owner can hide and keep the
''' window instead (by setting <see cref="SmoothEditWindow.CloseDelegateArgs.HideWindow"/>).
''' </summary>
Public Delegate Sub HandleCloseDelegate(sender As SmoothEditWindow, e As SmoothEditWindow.CloseDelegateArgs)
