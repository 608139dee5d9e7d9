' Abstract base for Myriad tasks tied to one station, whose KnownType attributes let data contract
' serialization resolve the five listed subclasses through this type.
Imports System.Runtime.Serialization
Imports GaldeLio.Directory6

Namespace MyriadTasks
<KnownType(GetType(AutoScheduleMyriadTask))>
<KnownType(GetType(UnScheduleMyriadTask))>
<KnownType(GetType(ScheduleAdvertsMyriadTask))>
<KnownType(GetType(RemoveAdvertsFromLogMyriadTask))>
<KnownType(GetType(UpdateLogWithListenerRequestsMyriadTask))>
Public MustInherit Class MyriadStationTaskBase
    Inherits MyriadTaskBase

    ''' <summary>
    ''' Each subclass supplies which station it acts on.
    ''' </summary>
    Public MustOverride ReadOnly Property StationId As Integer

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Arguments pass unchanged to MyriadTaskBase.
    ''' </summary>
    Protected Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
        MyBase.New(creator, database, directory)
    End Sub

End Class
End Namespace
