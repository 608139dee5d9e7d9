#Region " Imports "
#End Region ' Imports

''' <summary>
''' Event arguments for a directory event.
''' </summary>
Public Class DirectoryEventArgs
	Inherits EventArgs

#Region " Constructor "

	Private _Contact As Contact
	Public ReadOnly Property Contact As Contact
		Get
			Return _Contact
		End Get
	End Property

	Private _Reference As Integer
	Public ReadOnly Property Reference As Integer
		Get
			Return _Reference
		End Get
	End Property

	Public Sub New(ByVal theContact As Contact, ByVal theReference As Integer)
		_Contact = theContact
		_Reference = theReference
	End Sub

#End Region ' Constructor

End Class

''' <summary>
''' Event arguments for a directory operation event that can be canceled.
''' </summary>
Public Class DirectoryOperationEventArgs
	Inherits EventArgs

#Region " Constructor "

	Private _Contact As Contact
	Public ReadOnly Property Contact As Contact
		Get
			Return _Contact
		End Get
	End Property

	Private _Cancel As Boolean
	Public Property Cancel As Boolean
		Get
			Return _Cancel
		End Get
		Set(value As Boolean)
			_Cancel = value
		End Set
	End Property

	Public Sub New(ByVal theContact As Contact)
		_Contact = theContact
	End Sub

#End Region ' Constructor

End Class
