Option Strict On
Option Explicit On


Partial Public Class CLUnScheduleMyriadTaskView
    
    '''<summary>
    '''ThisControl Name control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents ThisControl As Global.GaldeLio.MyriadDatabaseCore6.UI.CLUnScheduleMyriadTaskView
    
    '''<summary>
    '''DOCStartUtc Name control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents DOCStartUtc As Global.GaldeLio.Common6.UI.DateOffsetControl
    
    '''<summary>
    '''DOCEndUtc Name control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents DOCEndUtc As Global.GaldeLio.Common6.UI.DateOffsetControl
End Class
