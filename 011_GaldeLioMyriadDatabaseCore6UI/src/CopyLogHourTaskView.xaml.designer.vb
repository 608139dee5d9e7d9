Option Strict On
Option Explicit On


Partial Public Class CopyLogHourTaskView
    
    '''<summary>
    '''ThisControl Name control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents ThisControl As Global.GaldeLio.MyriadDatabaseCore6.UI.CopyLogHourTaskView
    
    '''<summary>
    '''DOCSourceStartUtc Name control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents DOCSourceStartUtc As Global.GaldeLio.Common6.UI.DateOffsetControl
    
    '''<summary>
    '''DOCDestStartUtc Name control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents DOCDestStartUtc As Global.GaldeLio.Common6.UI.DateOffsetControl
End Class
