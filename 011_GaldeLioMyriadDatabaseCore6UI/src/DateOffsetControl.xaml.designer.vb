Partial Public Class DateOffsetControl
	Inherits System.Windows.Controls.UserControl
	
	'''<summary>
	'''ThisControl Name field
	'''</summary>
	Friend WithEvents ThisControl As GaldeLio.MyriadDatabaseCore6.UI.DateOffsetControl
	
	'''<summary>
	'''MainCombo Name field
	'''</summary>
	Private WithEvents MainCombo As Telerik.Windows.Controls.RadComboBox
End Class
