' Builds fixed XML fragments describing audio components for the multitrack export: two variants
' of an effect-component record and one output-component record with four parameter entries. Each
' function creates a new, unattached XElement tree with no namespace and only constant text
' values, and returns it for the caller to add into a larger document. The functions read no
' fields and share no state, so they can be called in any order and any number of times. Because
' each call builds new elements, no returned node already has a parent.
Option Strict Off

Imports System.Xml.Linq
Imports GaldeLio.Common6

Partial Public Class AuditionExport


    Implements IMultiTrackExportProvider


#Region "Audio Effect Component"


    ''' <summary>
    ''' Returns one effect-component record. Children are added in ordinal order of their names
    ''' (uppercase before lowercase, and guid_10 and guid_11 before guid_2), and every builder here
    ''' keeps that order, so add any new field at its sorted place.
    ''' </summary>
    Private Function GetNode_AudioEffectComponentInfo() As XElement

        ' The empty namespace string puts every element in no namespace, so the serialized names
        ' carry no prefix or xmlns.
        Dim e_root As XElement = New XElement(XName.Get("AudioEffectComponentInfo", ""))

        ' Passing an empty string as content makes the element non-empty in LINQ to XML, so it
        ' serializes as a start and end tag pair rather than a self-closing tag; leaving out the
        ' content argument would change that.
        e_root.Add(New XElement(XName.Get("AudioParamsList", ""), ""))


        ' This constant is one of three values that set this record apart from the master variant,
        ' which writes "0" here.
        e_root.Add(New XElement(XName.Get("componentType", ""), "1213258632"))

        e_root.Add(New XElement(XName.Get("effectParamsString", ""), ""))


        e_root.Add(New XElement(XName.Get("groupName", ""), ""))


        ' All guid_N fields are written as "0" except guid_8 below.
        e_root.Add(New XElement(XName.Get("guid_1", ""), "0"))


        e_root.Add(New XElement(XName.Get("guid_10", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_11", ""), "0"))

        e_root.Add(New XElement(XName.Get("guid_2", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_3", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_4", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_5", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_6", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_7", ""), "0"))
        ' guid_8 is "20" in this variant and "0" in the master variant.
        e_root.Add(New XElement(XName.Get("guid_8", ""), "20"))
        e_root.Add(New XElement(XName.Get("guid_9", ""), "0"))

        ' Written as text exactly as given; no numeric conversion happens, so its range never
        ' reaches an integer type. The master variant writes "0".
        e_root.Add(New XElement(XName.Get("initialDelay", ""), "-4294967296"))

        e_root.Add(New XElement(XName.Get("isBypass", ""), "0"))

        e_root.Add(New XElement(XName.Get("name", ""), ""))


        Return e_root

    End Function

    ''' <summary>
    ''' Same element names and order as GetNode_AudioEffectComponentInfo; only componentType, guid_8
    ''' and initialDelay differ, all set to "0" here.
    ''' </summary>
    Private Function GetNode_AudioEffectComponentInfoMaster() As XElement

        Dim e_root As XElement = New XElement(XName.Get("AudioEffectComponentInfo", ""))

        e_root.Add(New XElement(XName.Get("AudioParamsList", ""), ""))


        e_root.Add(New XElement(XName.Get("componentType", ""), "0"))

        e_root.Add(New XElement(XName.Get("effectParamsString", ""), ""))


        e_root.Add(New XElement(XName.Get("groupName", ""), ""))


        e_root.Add(New XElement(XName.Get("guid_1", ""), "0"))


        e_root.Add(New XElement(XName.Get("guid_10", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_11", ""), "0"))

        e_root.Add(New XElement(XName.Get("guid_2", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_3", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_4", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_5", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_6", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_7", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_8", ""), "0"))
        e_root.Add(New XElement(XName.Get("guid_9", ""), "0"))

        e_root.Add(New XElement(XName.Get("initialDelay", ""), "0"))

        e_root.Add(New XElement(XName.Get("isBypass", ""), "0"))

        e_root.Add(New XElement(XName.Get("name", ""), ""))


        Return e_root

    End Function


    ''' <summary>
    ''' Returns one output-component record whose AudioParamsList holds four indexed entries. Each
    ''' entry has one AudioParamInfo with an EnvelopeInfo holding a single envelope point at dwAt 0.
    ''' The point's value always equals that entry's parameterValueForRendering: entries 0 and 3 use
    ''' "0.", entries 1 and 2 use "1.".
    ''' </summary>
    Private Function GetNode_AudioOutputComponentInfo() As XElement

        Dim e_root As XElement = New XElement(XName.Get("AudioOutputComponentInfo", ""))


        ' Elements are built from the innermost outward and attached to parents afterward. The
        ' order of the Add calls alone decides child order, so any reordering here changes the
        ' output.
        Dim e_AudioParamsList As XElement = New XElement(XName.Get("AudioParamsList", ""))

        ' Entries are told apart by the numeric suffix in the element name (AudioParamsList_0 to
        ' _3), not by an attribute.
        Dim e_AudioParamsList_0 As XElement = New XElement(XName.Get("AudioParamsList_0", ""))

        Dim e_AudioParamInfo As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim e_EnvelopeInfo As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim e_EnvelopePointList As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim e_EnvelopePointList_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim e_EnvelopePoint As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        e_EnvelopePoint.Add(New XElement(XName.Get("dwAt", ""), "0"))
        ' Numeric values are written with a trailing point and no fractional digits, for example
        ' "0." and "1."; they are plain strings, so this form is emitted exactly as typed.
        e_EnvelopePoint.Add(New XElement(XName.Get("value", ""), "0."))
        e_EnvelopePointList_0.Add(e_EnvelopePoint)
        e_EnvelopePointList.Add(e_EnvelopePointList_0)
        e_EnvelopeInfo.Add(e_EnvelopePointList)
        ' The same LineColor constant is used in all four entries.
        e_EnvelopeInfo.Add(New XElement(XName.Get("LineColor", ""), "5998254"))
        e_EnvelopeInfo.Add(New XElement(XName.Get("bSplined", ""), "0"))
        e_EnvelopeInfo.Add(New XElement(XName.Get("dwAt", ""), "0"))
        e_EnvelopeInfo.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        e_EnvelopeInfo.Add(New XElement(XName.Get("dwSize", ""), "0"))
        ' szName is the only text that labels each entry; the other envelope fields in entries 0
        ' to 2 are identical.
        e_EnvelopeInfo.Add(New XElement(XName.Get("szName", ""), "Power On/Off"))
        e_EnvelopeInfo.Add(New XElement(XName.Get("uiType", ""), "0"))
        e_AudioParamInfo.Add(e_EnvelopeInfo)

        ' bIsAutomatable and bSafeDuringWrite follow the envelope; ordinal order puts EnvelopeInfo
        ' first because it starts with an uppercase letter.
        e_AudioParamInfo.Add(New XElement(XName.Get("bIsAutomatable", ""), "0"))
        e_AudioParamInfo.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        e_AudioParamInfo.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0."))
        e_AudioParamsList_0.Add(e_AudioParamInfo)
        e_AudioParamsList.Add(e_AudioParamsList_0)


        ' The __1, __2 and __3 suffixes exist only in the local variable names; the element names
        ' repeat unchanged in each entry.
        Dim e_AudioParamsList_1 As XElement = New XElement(XName.Get("AudioParamsList_1", ""))
        Dim e_AudioParamInfo__1 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim e_EnvelopeInfo__1 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim e_EnvelopePointList__1 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim e_EnvelopePointList_0__1 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim e_EnvelopePoint__1 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        e_EnvelopePoint__1.Add(New XElement(XName.Get("dwAt", ""), "0"))
        ' Starting value "1." for this entry; parameterValueForRendering below must match it.
        e_EnvelopePoint__1.Add(New XElement(XName.Get("value", ""), "1."))
        e_EnvelopePointList_0__1.Add(e_EnvelopePoint__1)
        e_EnvelopePointList__1.Add(e_EnvelopePointList_0__1)
        e_EnvelopeInfo__1.Add(e_EnvelopePointList__1)
        e_EnvelopeInfo__1.Add(New XElement(XName.Get("LineColor", ""), "5998254"))
        e_EnvelopeInfo__1.Add(New XElement(XName.Get("bSplined", ""), "0"))
        e_EnvelopeInfo__1.Add(New XElement(XName.Get("dwAt", ""), "0"))
        e_EnvelopeInfo__1.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        e_EnvelopeInfo__1.Add(New XElement(XName.Get("dwSize", ""), "0"))
        e_EnvelopeInfo__1.Add(New XElement(XName.Get("szName", ""), "Output Left Volume"))
        e_EnvelopeInfo__1.Add(New XElement(XName.Get("uiType", ""), "0"))
        e_AudioParamInfo__1.Add(e_EnvelopeInfo__1)

        e_AudioParamInfo__1.Add(New XElement(XName.Get("bIsAutomatable", ""), "0"))
        e_AudioParamInfo__1.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        e_AudioParamInfo__1.Add(New XElement(XName.Get("parameterValueForRendering", ""), "1."))
        e_AudioParamsList_1.Add(e_AudioParamInfo__1)
        e_AudioParamsList.Add(e_AudioParamsList_1)


        ' Third entry mirrors the second except for its szName.
        Dim e_AudioParamsList_2 As XElement = New XElement(XName.Get("AudioParamsList_2", ""))
        Dim e_AudioParamInfo__2 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim e_EnvelopeInfo__2 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim e_EnvelopePointList__2 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim e_EnvelopePointList_0__2 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim e_EnvelopePoint__2 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        e_EnvelopePoint__2.Add(New XElement(XName.Get("dwAt", ""), "0"))
        e_EnvelopePoint__2.Add(New XElement(XName.Get("value", ""), "1."))
        e_EnvelopePointList_0__2.Add(e_EnvelopePoint__2)
        e_EnvelopePointList__2.Add(e_EnvelopePointList_0__2)
        e_EnvelopeInfo__2.Add(e_EnvelopePointList__2)
        e_EnvelopeInfo__2.Add(New XElement(XName.Get("LineColor", ""), "5998254"))
        e_EnvelopeInfo__2.Add(New XElement(XName.Get("bSplined", ""), "0"))
        e_EnvelopeInfo__2.Add(New XElement(XName.Get("dwAt", ""), "0"))
        e_EnvelopeInfo__2.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        e_EnvelopeInfo__2.Add(New XElement(XName.Get("dwSize", ""), "0"))
        e_EnvelopeInfo__2.Add(New XElement(XName.Get("szName", ""), "Output Right Volume"))
        e_EnvelopeInfo__2.Add(New XElement(XName.Get("uiType", ""), "0"))
        e_AudioParamInfo__2.Add(e_EnvelopeInfo__2)

        e_AudioParamInfo__2.Add(New XElement(XName.Get("bIsAutomatable", ""), "0"))
        e_AudioParamInfo__2.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        e_AudioParamInfo__2.Add(New XElement(XName.Get("parameterValueForRendering", ""), "1."))
        e_AudioParamsList_2.Add(e_AudioParamInfo__2)
        e_AudioParamsList.Add(e_AudioParamsList_2)


        ' Fourth entry differs from the first three: uiType is "2" and bIsAutomatable is "1",
        ' while its point and rendering value are "0.".
        Dim e_AudioParamsList_3 As XElement = New XElement(XName.Get("AudioParamsList_3", ""))
        Dim e_AudioParamInfo__3 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim e_EnvelopeInfo__3 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim e_EnvelopePointList__3 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim e_EnvelopePointList_0__3 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim e_EnvelopePoint__3 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        e_EnvelopePoint__3.Add(New XElement(XName.Get("dwAt", ""), "0"))
        e_EnvelopePoint__3.Add(New XElement(XName.Get("value", ""), "0."))
        e_EnvelopePointList_0__3.Add(e_EnvelopePoint__3)
        e_EnvelopePointList__3.Add(e_EnvelopePointList_0__3)
        e_EnvelopeInfo__3.Add(e_EnvelopePointList__3)
        e_EnvelopeInfo__3.Add(New XElement(XName.Get("LineColor", ""), "5998254"))
        e_EnvelopeInfo__3.Add(New XElement(XName.Get("bSplined", ""), "0"))
        e_EnvelopeInfo__3.Add(New XElement(XName.Get("dwAt", ""), "0"))
        e_EnvelopeInfo__3.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        e_EnvelopeInfo__3.Add(New XElement(XName.Get("dwSize", ""), "0"))
        e_EnvelopeInfo__3.Add(New XElement(XName.Get("szName", ""), "Output Pan"))
        e_EnvelopeInfo__3.Add(New XElement(XName.Get("uiType", ""), "2"))
        e_AudioParamInfo__3.Add(e_EnvelopeInfo__3)

        e_AudioParamInfo__3.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        e_AudioParamInfo__3.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        e_AudioParamInfo__3.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0."))
        e_AudioParamsList_3.Add(e_AudioParamInfo__3)
        ' All four entries go into AudioParamsList before that list is attached to the root.
        e_AudioParamsList.Add(e_AudioParamsList_3)

        ' The parameter list is the first child of the root, ahead of the scalar fields, matching
        ' ordinal name order.
        e_root.Add(e_AudioParamsList)
        e_root.Add(New XElement(XName.Get("busID", ""), "0"))

        ' componentType here is "7", unlike either effect variant.
        e_root.Add(New XElement(XName.Get("componentType", ""), "7"))


        e_root.Add(New XElement(XName.Get("initialDelay", ""), "0"))

        e_root.Add(New XElement(XName.Get("isBypass", ""), "0"))

        e_root.Add(New XElement(XName.Get("isSumDown", ""), "0"))

        ' outputChannels is "2", which matches the separate left and right volume entries above.
        e_root.Add(New XElement(XName.Get("outputChannels", ""), "2"))

        e_root.Add(New XElement(XName.Get("pannerMode", ""), "1"))


        ' The returned tree has no parent, so the caller owns where it is placed.
        Return e_root

    End Function

#End Region


End Class
