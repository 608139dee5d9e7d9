Imports GaldeLio.Common6

Namespace MyriadNewsDatabaseCore6

    ''' <summary>
    ''' How a news source's settings file keeps its priority codes: the text to match (in CDATA, as
    ''' the category codes keep theirs) and the priority it gives.
    ''' </summary>
    Public Module modNewsGeneral

        Public Function ToXElement(code As NewsPriorityCode, name As String) As XElement
            Dim e As New XElement(XName.Get(name))
            e.Add(XmlFn.ToXElementCData(code.TextToMatch, "text"))
            e.Add(XmlFn.ToXElement(code.PriorityReference, "priority"))
            Return e
        End Function

        ''' <summary>
        ''' Nothing for no element; a value that can't be read keeps its default.
        ''' </summary>
        Public Function ReadNewsPriorityCodeFromXElement(el As XElement) As NewsPriorityCode
            If el Is Nothing Then Return Nothing
            Return New NewsPriorityCode With {
                .TextToMatch = XmlFn.ReadSettingFromXml(el, "text", ""),
                .PriorityReference = XmlFn.ReadSettingFromXml(Of Integer)(el, "priority", 0)}
        End Function

    End Module

End Namespace
