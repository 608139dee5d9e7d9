Imports System.Globalization

''' <summary>
''' Members of ModGeneral (018's Publishing6/modGeneral.vb, compiled into this part) that the suite's
''' callers use beyond those of that file.
''' </summary>
Partial Module ModGeneral

    ''' <summary>
    ''' The whole part of the value, the fraction dropped towards zero.
    ''' </summary>
    Public Function TruncateToInt32(ByVal value As Double) As Integer
        Return CInt(Math.Truncate(value))
    End Function
    ''' <summary>
    ''' Adds the items one by one, so an ObservableCollection raises CollectionChanged for each.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub AddRange(Of T)(collection As Collections.ObjectModel.Collection(Of T), items As IEnumerable(Of T))
        For Each item As T In items
            collection.Add(item)
        Next
    End Sub
    ''' <summary>
    ''' An enum member widens both to [Enum] and to the numeric types above; this overload
    ''' takes it first and hands it to the [Enum] one.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToInvariantString(Of T As Structure)(ByVal value As T) As String
        Dim boxed As Object = value
        If TypeOf boxed Is [Enum] Then Return ToInvariantString(DirectCast(boxed, [Enum]))
        Return Convert.ToString(boxed, CultureInfo.InvariantCulture)
    End Function

End Module
