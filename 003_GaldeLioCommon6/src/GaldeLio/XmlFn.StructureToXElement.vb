Imports System.Runtime.CompilerServices
Imports System.Xml.Linq

''' <summary>
''' Members of XmlFn (032's GaldeLio/XmlFn.vb, compiled into this part) that the suite's callers use
''' beyond those of that file.
''' </summary>
Partial Module XmlFn

    ' An enum member widens both to [Enum] and to the numeric types above; this overload takes it
    ' first and hands it to the [Enum] one. Other structures are written as XElement writes them.
    <Extension()>
    Public Function ToXElement(Of T As Structure)(value As T, nodeName As XName) As XElement
        Dim boxed As Object = value
        If TypeOf boxed Is [Enum] Then Return ToXElement(DirectCast(boxed, [Enum]), nodeName)
        Return New XElement(nodeName, boxed)
    End Function

End Module
