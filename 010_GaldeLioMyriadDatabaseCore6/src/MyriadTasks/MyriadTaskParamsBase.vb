' Base for task parameter objects: it raises PropertyChanged for the setters of derived classes
' and turns the whole instance into JSON with Newtonsoft. Because the object's runtime type is
' serialized, properties that derived classes declare are included.
Option Strict On

Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace MyriadTasks
    Public MustInherit Class MyriadTaskParamsBase

        Implements INotifyPropertyChanged

#Region "Events"

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' CallerMemberName fills propName with the calling member's name when it is omitted; the
        ''' setters in the derived classes pass the name explicitly.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional ByVal propName As String = Nothing)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub


        Public Function ToJson() As String
            Return JsonConvert.SerializeObject(Me)
        End Function


#End Region
    End Class
End Namespace
