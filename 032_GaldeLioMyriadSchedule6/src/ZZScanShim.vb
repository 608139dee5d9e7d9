' TEMPORARY scan-only shim (not in the real build); deleted before the end.
Namespace Global.GaldeLio.MyriadMediaEditorCore6.UI
    Partial Public Class SmoothEditWindow
        Inherits Window
        Public Class CloseDelegateArgs
        End Class
    End Class
End Namespace
