' Builds an EffectSlots XML element holding sixteen numbered effect slots, each marked empty, for
' the Audition export.
Imports System.Security
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ILMSupport.Logging
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadDatabaseCore6.TrackBuilders
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core.CriteriaElement
Partial Public Class AuditionExport
    Implements IMultiTrackExportProvider

#Region "Audition>>Zeitgeist Node Generation"

    Private Function GetNode_EffectSlots() As XElement
        ' Slot numbers 0 to 15 in text sort order (10 follows 1, 2 follows 15); children are
        ' appended in this order.
        Dim EffectSlotOrder As Integer() = {0, 1, 10, 11, 12, 13, 14, 15, 2, 3, 4, 5, 6, 7, 8, 9}
        Dim Elements = <EffectSlots></EffectSlots>
        For i As Integer = 0 To EffectSlotOrder.GetUpperBound(0)
            ' The element name embeds the slot number, e.g. EffectSlots_10, and isEffectInSlot 0
            ' marks the slot empty.
            Dim subeffectstring As XElement = XElement.Parse("<EffectSlots_" & EffectSlotOrder(i) & "><EffectSlot><isEffectInSlot>0</isEffectInSlot></EffectSlot></EffectSlots_" & EffectSlotOrder(i) & ">")
            Elements.Add(subeffectstring)
        Next
        Return Elements
    End Function

#End Region

End Class
