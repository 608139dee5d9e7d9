''' <summary>
''' Event arguments of the Directory's views: the contact concerned and its reference.
''' </summary>
Public Class DirectoryEventArgs
    Inherits GaldeLio.Directory6.DirectoryEventArgs

    Public Sub New(theContact As Contact, theReference As Integer)
        MyBase.New(theContact, theReference)
    End Sub
End Class
