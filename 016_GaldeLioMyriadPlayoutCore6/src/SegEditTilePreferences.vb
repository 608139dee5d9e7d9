Imports System.ComponentModel

''' <summary>
''' Preferences for the segment editor tile.
''' </summary>
Public Class SegEditTilePreferences
    Inherits TilePreferencesBase
    ''' <summary>
    ''' Waveforms are shown by default.
    ''' </summary>
    Private _ShowWaveforms As Boolean = True
    ''' <summary>
    ''' The setter raises a notification only when the stored value actually changes. Assigning True
    ''' on a new instance, where the field already starts True, therefore reaches no listener. This
    ''' class declares no NotifyPropertyChanged, so the call below resolves to the one inherited
    ''' from TilePreferencesBase.
    ''' </summary>
    Property ShowWaveforms As Boolean
        Get
            Return _ShowWaveforms
        End Get
        Set(value As Boolean)
            ' Equals compares the two Boolean values, so an unchanged assignment skips both the
            ' store and the notification. A binding that writes the same value back on each update
            ' therefore does not fire a second event.
            If Not _ShowWaveforms.Equals(value) Then
                _ShowWaveforms = value
                ' The name string must match the property name exactly, since listeners compare it
                ' with the property they watch. A misspelling still compiles, but bound controls
                ' would then miss the change.
                NotifyPropertyChanged("ShowWaveforms")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reports -1 when waveforms are on and 0 when they are off, since CInt(True) is -1. Add
    ''' throws if "showWaveforms" is already in the dictionary. The key does not clash with any
    ''' media library key.
    ''' </summary>
    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        ' The Integer from CInt widens to Double, so the entry is -1.0 or 0.0. Only one entry is
        ' appended here, and the caller keeps ownership of both dictionaries.
        metrics.Add("showWaveforms", CInt(ShowWaveforms))
    End Sub
End Class

''' <summary>
''' Holds which fields an ad-booking import should bring in. The class raises its own
''' PropertyChanged rather than deriving from TilePreferencesBase. Every flag starts False, so a
''' new instance gives HasAnyImportOptions = False.
''' </summary>
Public Class ImportFromAdManager4Params
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so no null check is needed.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        ' Handlers run synchronously before the setter returns. Each setter stores its field
        ' before calling this, so a handler that reads the property sees the new value.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' Declaring the event with Implements is what lets binding code that listens through
    ''' INotifyPropertyChanged receive these notifications.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Private _ImportTitle As Boolean = False
    ''' <summary>
    ''' ImportTitle follows the change-only pattern: setting False on a new instance raises nothing,
    ''' and a change to True raises "ImportTitle" once. Its metric key is "itemTitle".
    ''' </summary>
    Property ImportTitle As Boolean
        Get
            Return _ImportTitle
        End Get
        Set(value As Boolean)
            ' Skipping equal values keeps listeners from reacting to assignments that change
            ' nothing.
            If Not _ImportTitle.Equals(value) Then
                _ImportTitle = value
                NotifyPropertyChanged("ImportTitle")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This field backs the ImportContact property below, not a property of its own name. Its value
    ''' appears in the metrics under "contact".
    ''' </summary>
    Private _ImportArtists As Boolean = False
    ''' <summary>
    ''' The notification carries the property name ImportContact, because bindings match on that
    ''' name and not on the backing field.
    ''' </summary>
    Property ImportContact As Boolean
        Get
            Return _ImportArtists
        End Get
        Set(value As Boolean)
            ' The same change check guards this flag. A repeated True assignment leaves the field
            ' untouched and raises no event.
            If Not _ImportArtists.Equals(value) Then
                _ImportArtists = value
                NotifyPropertyChanged("ImportContact")
            End If
        End Set
    End Property

    Private _ImportCategory As Boolean = False
    ''' <summary>
    ''' ImportCategory appears in HasAnyImportOptions and under the "category" metric key.
    ''' </summary>
    Property ImportCategory As Boolean
        Get
            Return _ImportCategory
        End Get
        Set(value As Boolean)
            If Not _ImportCategory.Equals(value) Then
                _ImportCategory = value
                NotifyPropertyChanged("ImportCategory")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This field has no initializer but still starts False, the Boolean default.
    ''' </summary>
    Private _ImportCollisions As Boolean
    ''' <summary>
    ''' ImportCollisions and ImportOtherCollisions are independent flags with separate fields,
    ''' events and the metric keys "collisions" and "otherCollisions". Setting one leaves the other
    ''' unchanged.
    ''' </summary>
    Property ImportCollisions As Boolean
        Get
            Return _ImportCollisions
        End Get
        Set(value As Boolean)
            If Not _ImportCollisions.Equals(value) Then
                _ImportCollisions = value
                NotifyPropertyChanged("ImportCollisions")
            End If
        End Set
    End Property


    Private _ImportHourRestrictions As Boolean = False
    ''' <summary>
    ''' ImportHourRestrictions reports under "hourRestrictions". That is the same key the playout
    ''' options use for their flag of the same name.
    ''' </summary>
    Property ImportHourRestrictions As Boolean
        Get
            Return _ImportHourRestrictions
        End Get
        Set(value As Boolean)
            If Not _ImportHourRestrictions.Equals(value) Then
                _ImportHourRestrictions = value
                NotifyPropertyChanged("ImportHourRestrictions")
            End If
        End Set
    End Property

    Private _ImportRunDates As Boolean = False
    ''' <summary>
    ''' ImportRunDates is reported under "runDates" in the metrics.
    ''' </summary>
    Property ImportRunDates As Boolean
        Get
            Return _ImportRunDates
        End Get
        Set(value As Boolean)
            If Not _ImportRunDates.Equals(value) Then
                _ImportRunDates = value
                NotifyPropertyChanged("ImportRunDates")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Like _ImportCollisions, this field relies on the Boolean default of False rather than an
    ''' initializer.
    ''' </summary>
    Private _ImportOtherCollisions As Boolean
    Property ImportOtherCollisions As Boolean
        Get
            Return _ImportOtherCollisions
        End Get
        Set(value As Boolean)
            If Not _ImportOtherCollisions.Equals(value) Then
                _ImportOtherCollisions = value
                NotifyPropertyChanged("ImportOtherCollisions")
            End If
        End Set
    End Property

    Private _ImportNotes As Boolean
    ''' <summary>
    ''' ImportNotes starts False through the Boolean default. Its metric key is "notes".
    ''' </summary>
    Property ImportNotes As Boolean
        Get
            Return _ImportNotes
        End Get
        Set(value As Boolean)
            If Not _ImportNotes.Equals(value) Then
                _ImportNotes = value
                NotifyPropertyChanged("ImportNotes")
            End If
        End Set
    End Property

    Private _ImportTheirReferenceAsDesc As Boolean
    ''' <summary>
    ''' ImportTheirReferenceAsDesc is checked last in HasAnyImportOptions. Its metric key is the
    ''' shorter "theirReference".
    ''' </summary>
    Property ImportTheirReferenceAsDesc As Boolean
        Get
            Return _ImportTheirReferenceAsDesc
        End Get
        Set(value As Boolean)
            If Not _ImportTheirReferenceAsDesc.Equals(value) Then
                _ImportTheirReferenceAsDesc = value
                NotifyPropertyChanged("ImportTheirReferenceAsDesc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' True when at least one of the nine flags is set. OrElse stops at the first True. A flag
    ''' added to the class must also be added here, or this returns False when only that flag is
    ''' set.
    ''' </summary>
    Function HasAnyImportOptions() As Boolean
        ' Operand order does not change the result. For example, with only
        ' ImportTheirReferenceAsDesc set, the first eight getters return False, the last returns
        ' True, and the function returns True.
        Return ImportTitle OrElse ImportContact OrElse ImportCategory OrElse ImportCollisions OrElse ImportHourRestrictions OrElse ImportRunDates OrElse ImportOtherCollisions OrElse ImportNotes OrElse ImportTheirReferenceAsDesc
    End Function

    ''' <summary>
    ''' Builds a new dictionary on every call, so repeated calls never hit Add's duplicate-key
    ''' exception. Each Boolean converts to Double as -1 for True and 0 for False, the same
    ''' values CInt gives in the tile preferences. For example, with only ImportNotes set,
    ''' "notes" is -1 and the other eight keys are 0. Keys differ from the property names:
    ''' ImportTitle is "itemTitle" and ImportTheirReferenceAsDesc is "theirReference".
    ''' </summary>
    Function GetMetrics() As Dictionary(Of String, Double)
        ' A fresh dictionary per call means callers can change or keep the result without
        ' affecting later calls.
        Dim res As New Dictionary(Of String, Double)
        ' The Boolean argument converts implicitly to Double. That conversion is narrowing in
        ' Visual Basic, so these calls compile only where Option Strict is Off.
        res.Add("itemTitle", ImportTitle)
        res.Add("contact", ImportContact)
        res.Add("category", ImportCategory)
        res.Add("collisions", ImportCollisions)
        res.Add("hourRestrictions", ImportHourRestrictions)
        res.Add("runDates", ImportRunDates)
        res.Add("otherCollisions", ImportOtherCollisions)
        res.Add("notes", ImportNotes)
        ' All nine keys are distinct, so none of these Add calls can collide within one
        ' dictionary.
        res.Add("theirReference", ImportTheirReferenceAsDesc)
        ' The dictionary belongs to the caller. The instance keeps no reference to it, so later
        ' flag changes do not alter a dictionary already returned.
        Return res
    End Function

End Class

''' <summary>
''' Holds which fields a playout import should bring in: 32 flags, all False on a new instance.
''' It uses the same change-only notification pattern as the ad-booking options.
''' </summary>
Public Class ImportInfoFromPlayout4Params
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' This copies the ad-booking options' notifier rather than sharing it. Each setter in this
    ''' class stores its field first and then calls this with its own property name.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' The Implements clause exposes this event through INotifyPropertyChanged, which is how
    ''' binding code subscribes to the 32 flags.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Private _ImportTitle As Boolean = False
    ''' <summary>
    ''' ImportTitle reports under the metric key "itemTitle", matching the key the ad-booking
    ''' options use for their title flag.
    ''' </summary>
    Property ImportTitle As Boolean
        Get
            Return _ImportTitle
        End Get
        Set(value As Boolean)
            If Not _ImportTitle.Equals(value) Then
                _ImportTitle = value
                NotifyPropertyChanged("ImportTitle")
            End If
        End Set
    End Property

    Private _ImportArtists As Boolean = False
    ''' <summary>
    ''' Unlike the ad-booking class, where _ImportArtists backs ImportContact, here this field backs
    ''' ImportArtists. It reports under "artists".
    ''' </summary>
    Property ImportArtists As Boolean
        Get
            Return _ImportArtists
        End Get
        Set(value As Boolean)
            If Not _ImportArtists.Equals(value) Then
                _ImportArtists = value
                NotifyPropertyChanged("ImportArtists")
            End If
        End Set
    End Property

    Private _ImportDescription As Boolean = False
    ''' <summary>
    ''' ImportDescription and ImportIsSweeper are tested together as one group in
    ''' HasAnyImportOptions.
    ''' </summary>
    Property ImportDescription As Boolean
        Get
            Return _ImportDescription
        End Get
        Set(value As Boolean)
            If Not _ImportDescription.Equals(value) Then
                _ImportDescription = value
                NotifyPropertyChanged("ImportDescription")
            End If
        End Set
    End Property

    Private _ImportAlbum As Boolean = False
    Property ImportAlbum As Boolean
        Get
            Return _ImportAlbum
        End Get
        Set(value As Boolean)
            If Not _ImportAlbum.Equals(value) Then
                _ImportAlbum = value
                NotifyPropertyChanged("ImportAlbum")
            End If
        End Set
    End Property

    Private _ImportDisplayAs As Boolean = False
    ''' <summary>
    ''' ImportDisplayAs shares a group with ImportAlbum in HasAnyImportOptions. Its metric key is
    ''' "displayAs".
    ''' </summary>
    Property ImportDisplayAs As Boolean
        Get
            Return _ImportDisplayAs
        End Get
        Set(value As Boolean)
            If Not _ImportDisplayAs.Equals(value) Then
                _ImportDisplayAs = value
                NotifyPropertyChanged("ImportDisplayAs")
            End If
        End Set
    End Property

    Private _ImportIsSweeper As Boolean = False
    ''' <summary>
    ''' The metric key for this flag is "playAsSweeper", which does not follow the property name.
    ''' </summary>
    Property ImportIsSweeper As Boolean
        Get
            Return _ImportIsSweeper
        End Get
        Set(value As Boolean)
            If Not _ImportIsSweeper.Equals(value) Then
                _ImportIsSweeper = value
                NotifyPropertyChanged("ImportIsSweeper")
            End If
        End Set
    End Property


    Private _ImportYear As Boolean = False
    ''' <summary>
    ''' ImportYear is tested in the first group of HasAnyImportOptions, together with title, artists
    ''' and bound items.
    ''' </summary>
    Property ImportYear As Boolean
        Get
            Return _ImportYear
        End Get
        Set(value As Boolean)
            If Not _ImportYear.Equals(value) Then
                _ImportYear = value
                NotifyPropertyChanged("ImportYear")
            End If
        End Set
    End Property


    ''' <summary>
    ''' This field has no initializer but starts False like the others.
    ''' </summary>
    Private _ImportBoundItems As Boolean
    ''' <summary>
    ''' ImportBoundItems reports under "boundItems" and belongs to the first group of
    ''' HasAnyImportOptions.
    ''' </summary>
    Property ImportBoundItems As Boolean
        Get
            Return _ImportBoundItems
        End Get
        Set(value As Boolean)
            If Not _ImportBoundItems.Equals(value) Then
                _ImportBoundItems = value
                NotifyPropertyChanged("ImportBoundItems")
            End If
        End Set
    End Property

    Private _ImportItemType As Boolean = False
    ''' <summary>
    ''' ImportItemType and ImportType are separate flags, reported under "itemType" and "type".
    ''' Setting one leaves the other unchanged.
    ''' </summary>
    Property ImportItemType As Boolean
        Get
            Return _ImportItemType
        End Get
        Set(value As Boolean)
            If Not _ImportItemType.Equals(value) Then
                _ImportItemType = value
                NotifyPropertyChanged("ImportItemType")
            End If
        End Set
    End Property

    Private _ImportCategory As Boolean = False
    Property ImportCategory As Boolean
        Get
            Return _ImportCategory
        End Get
        Set(value As Boolean)
            If Not _ImportCategory.Equals(value) Then
                _ImportCategory = value
                NotifyPropertyChanged("ImportCategory")
            End If
        End Set
    End Property

    Private _ImportThrowDepth As Boolean = False
    ''' <summary>
    ''' ImportThrowDepth is grouped with ImportLinkFollowedByAttributes in HasAnyImportOptions. It
    ''' reports under "throwDepth".
    ''' </summary>
    Property ImportThrowDepth As Boolean
        Get
            Return _ImportThrowDepth
        End Get
        Set(value As Boolean)
            If Not _ImportThrowDepth.Equals(value) Then
                _ImportThrowDepth = value
                NotifyPropertyChanged("ImportThrowDepth")
            End If
        End Set
    End Property

    Private _ImportType As Boolean = False
    Property ImportType As Boolean
        Get
            Return _ImportType
        End Get
        Set(value As Boolean)
            If Not _ImportType.Equals(value) Then
                _ImportType = value
                NotifyPropertyChanged("ImportType")
            End If
        End Set
    End Property

    Private _ImportGender As Boolean
    ''' <summary>
    ''' The fields from _ImportGender through _ImportCharacteristics rely on the Boolean default of
    ''' False, just like the initialized ones.
    ''' </summary>
    Property ImportGender As Boolean
        Get
            Return _ImportGender
        End Get
        Set(value As Boolean)
            If Not _ImportGender.Equals(value) Then
                _ImportGender = value
                NotifyPropertyChanged("ImportGender")
            End If
        End Set
    End Property

    Private _ImportEra As Boolean
    Property ImportEra As Boolean
        Get
            Return _ImportEra
        End Get
        Set(value As Boolean)
            If Not _ImportEra.Equals(value) Then
                _ImportEra = value
                NotifyPropertyChanged("ImportEra")
            End If
        End Set
    End Property

    Private _ImportStylesAsTags As Boolean
    ''' <summary>
    ''' ImportStylesAsTags reports under "stylesAsTags" and sits in the largest group of
    ''' HasAnyImportOptions, with seven flags.
    ''' </summary>
    Property ImportStylesAsTags As Boolean
        Get
            Return _ImportStylesAsTags
        End Get
        Set(value As Boolean)
            If Not _ImportStylesAsTags.Equals(value) Then
                _ImportStylesAsTags = value
                NotifyPropertyChanged("ImportStylesAsTags")
            End If
        End Set
    End Property

    Private _ImportCharacteristics As Boolean
    Property ImportCharacteristics As Boolean
        Get
            Return _ImportCharacteristics
        End Get
        Set(value As Boolean)
            If Not _ImportCharacteristics.Equals(value) Then
                _ImportCharacteristics = value
                NotifyPropertyChanged("ImportCharacteristics")
            End If
        End Set
    End Property


    Private _ImportHourRestrictions As Boolean = False
    ''' <summary>
    ''' ImportHourRestrictions is grouped with ImportRunDates in HasAnyImportOptions.
    ''' </summary>
    Property ImportHourRestrictions As Boolean
        Get
            Return _ImportHourRestrictions
        End Get
        Set(value As Boolean)
            If Not _ImportHourRestrictions.Equals(value) Then
                _ImportHourRestrictions = value
                NotifyPropertyChanged("ImportHourRestrictions")
            End If
        End Set
    End Property


    Private _ImportLinkFollowedByAttributes As Boolean
    ''' <summary>
    ''' ImportLinkFollowedByAttributes uses the full property name, minus "Import", as its metric
    ''' key "linkFollowedByAttributes".
    ''' </summary>
    Property ImportLinkFollowedByAttributes As Boolean
        Get
            Return _ImportLinkFollowedByAttributes
        End Get
        Set(value As Boolean)
            If Not _ImportLinkFollowedByAttributes.Equals(value) Then
                _ImportLinkFollowedByAttributes = value
                NotifyPropertyChanged("ImportLinkFollowedByAttributes")
            End If
        End Set
    End Property

    Private _ImportRunDates As Boolean = False
    Property ImportRunDates As Boolean
        Get
            Return _ImportRunDates
        End Get
        Set(value As Boolean)
            If Not _ImportRunDates.Equals(value) Then
                _ImportRunDates = value
                NotifyPropertyChanged("ImportRunDates")
            End If
        End Set
    End Property


    Private _ImportCRTitle As Boolean = False
    Property ImportCRTitle As Boolean
        Get
            Return _ImportCRTitle
        End Get
        Set(value As Boolean)
            If Not _ImportCRTitle.Equals(value) Then
                _ImportCRTitle = value
                NotifyPropertyChanged("ImportCRTitle")
            End If
        End Set
    End Property

    Private _ImportCRPerformer As Boolean = False
    Property ImportCRPerformer As Boolean
        Get
            Return _ImportCRPerformer
        End Get
        Set(value As Boolean)
            If Not _ImportCRPerformer.Equals(value) Then
                _ImportCRPerformer = value
                NotifyPropertyChanged("ImportCRPerformer")
            End If
        End Set
    End Property

    Private _ImportCRRecordingNumber As Boolean = False
    Property ImportCRRecordingNumber As Boolean
        Get
            Return _ImportCRRecordingNumber
        End Get
        Set(value As Boolean)
            If Not _ImportCRRecordingNumber.Equals(value) Then
                _ImportCRRecordingNumber = value
                NotifyPropertyChanged("ImportCRRecordingNumber")
            End If
        End Set
    End Property

    Private _ImportCRISRC As Boolean = False
    Property ImportCRISRC As Boolean
        Get
            Return _ImportCRISRC
        End Get
        Set(value As Boolean)
            If Not _ImportCRISRC.Equals(value) Then
                _ImportCRISRC = value
                NotifyPropertyChanged("ImportCRISRC")
            End If
        End Set
    End Property

    Private _ImportCRRecordLabel As Boolean = False
    Property ImportCRRecordLabel As Boolean
        Get
            Return _ImportCRRecordLabel
        End Get
        Set(value As Boolean)
            If Not _ImportCRRecordLabel.Equals(value) Then
                _ImportCRRecordLabel = value
                NotifyPropertyChanged("ImportCRRecordLabel")
            End If
        End Set
    End Property

    Private _ImportCRLicense As Boolean = False
    Property ImportCRLicense As Boolean
        Get
            Return _ImportCRLicense
        End Get
        Set(value As Boolean)
            If Not _ImportCRLicense.Equals(value) Then
                _ImportCRLicense = value
                NotifyPropertyChanged("ImportCRLicense")
            End If
        End Set
    End Property

    Private _ImportCRComposer As Boolean = False
    Property ImportCRComposer As Boolean
        Get
            Return _ImportCRComposer
        End Get
        Set(value As Boolean)
            If Not _ImportCRComposer.Equals(value) Then
                _ImportCRComposer = value
                NotifyPropertyChanged("ImportCRComposer")
            End If
        End Set
    End Property

    Private _ImportCRLyricist As Boolean = False
    Property ImportCRLyricist As Boolean
        Get
            Return _ImportCRLyricist
        End Get
        Set(value As Boolean)
            If Not _ImportCRLyricist.Equals(value) Then
                _ImportCRLyricist = value
                NotifyPropertyChanged("ImportCRLyricist")
            End If
        End Set
    End Property

    Private _ImportCRPublisher As Boolean = False
    Property ImportCRPublisher As Boolean
        Get
            Return _ImportCRPublisher
        End Get
        Set(value As Boolean)
            If Not _ImportCRPublisher.Equals(value) Then
                _ImportCRPublisher = value
                NotifyPropertyChanged("ImportCRPublisher")
            End If
        End Set
    End Property

    Private _ImportCRPromoter As Boolean = False
    Property ImportCRPromoter As Boolean
        Get
            Return _ImportCRPromoter
        End Get
        Set(value As Boolean)
            If Not _ImportCRPromoter.Equals(value) Then
                _ImportCRPromoter = value
                NotifyPropertyChanged("ImportCRPromoter")
            End If
        End Set
    End Property

    Private _ImportCRCustom1 As Boolean = False
    Property ImportCRCustom1 As Boolean
        Get
            Return _ImportCRCustom1
        End Get
        Set(value As Boolean)
            If Not _ImportCRCustom1.Equals(value) Then
                _ImportCRCustom1 = value
                NotifyPropertyChanged("ImportCRCustom1")
            End If
        End Set
    End Property

    Private _ImportCRCustom2 As Boolean = False
    Property ImportCRCustom2 As Boolean
        Get
            Return _ImportCRCustom2
        End Get
        Set(value As Boolean)
            If Not _ImportCRCustom2.Equals(value) Then
                _ImportCRCustom2 = value
                NotifyPropertyChanged("ImportCRCustom2")
            End If
        End Set
    End Property

    Private _ImportCRCustom3 As Boolean = False
    Property ImportCRCustom3 As Boolean
        Get
            Return _ImportCRCustom3
        End Get
        Set(value As Boolean)
            If Not _ImportCRCustom3.Equals(value) Then
                _ImportCRCustom3 = value
                NotifyPropertyChanged("ImportCRCustom3")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Or evaluates every operand. The getters only read fields, though, so the result matches
    ''' OrElse. Each group returns True as soon as one of its flags is set. All 32 flags are
    ''' covered, and a new flag needs a line here, or an import with only that flag set counts
    ''' as having no options.
    ''' </summary>
    Function HasAnyImportOptions() As Boolean
        ' The groups are tested in order, and the first group containing a set flag returns. For
        ' example, with only ImportCRLicense set, the first six groups are False and the function
        ' returns True at the last group.
        If ImportTitle Or
                ImportArtists Or
                ImportYear Or
                ImportBoundItems Then Return True

        ' A set ImportAlbum or ImportDisplayAs returns here only when none of the first group's
        ' four flags is set.
        If ImportDisplayAs Or
                ImportAlbum Then Return True

        If ImportDescription Or
                ImportIsSweeper Then Return True

        ' This group covers the seven classification flags, including both ImportItemType and
        ' ImportType.
        If ImportItemType Or
                ImportCategory Or
                ImportType Or
                ImportGender Or
                ImportEra Or
                ImportStylesAsTags Or
                ImportCharacteristics Then Return True

        If ImportThrowDepth Or
                ImportLinkFollowedByAttributes Then Return True

        If ImportRunDates Or
                ImportHourRestrictions Then Return True

        ' The 13 CR flags are split over this group and the next. A new CR flag can go in either
        ' one, as long as it is included somewhere.
        If ImportCRTitle Or
                ImportCRComposer Or
                ImportCRCustom1 Or
                ImportCRCustom2 Or
                ImportCRCustom3 Then Return True

        ' This last group holds the remaining eight CR flags. Together the eight groups list each
        ' of the 32 flags exactly once.
        If ImportCRISRC Or
                ImportCRLicense Or
                ImportCRLyricist Or
                ImportCRPerformer Or
                ImportCRPromoter Or
                ImportCRPublisher Or
                ImportCRRecordLabel Or
                ImportCRRecordingNumber Then Return True

        ' This is reached only when every flag is False, as on a new instance.
        Return False
    End Function

    ''' <summary>
    ''' A new dictionary with one entry per flag, 32 in all, is built on each call. Each value
    ''' converts from Boolean to Double as -1 or 0. For example, with only ImportIsSweeper set,
    ''' "playAsSweeper" is -1 and the other 31 keys are 0. The Add order follows neither the
    ''' declaration order nor the grouping in HasAnyImportOptions.
    ''' </summary>
    Function GetMetrics() As Dictionary(Of String, Double)
        Dim res As New Dictionary(Of String, Double)
        ' As in the ad-booking metrics, the implicit Boolean-to-Double conversion relies on Option
        ' Strict being Off.
        res.Add("itemTitle", ImportTitle)
        res.Add("artists", ImportArtists)
        res.Add("description", ImportDescription)
        res.Add("displayAs", ImportDisplayAs)
        res.Add("playAsSweeper", ImportIsSweeper)
        res.Add("album", ImportAlbum)
        res.Add("year", ImportYear)
        res.Add("boundItems", ImportBoundItems)
        res.Add("runDates", ImportRunDates)
        res.Add("copyrightTitle", ImportCRTitle)
        res.Add("copyrightPerformer", ImportCRPerformer)
        res.Add("copyrightRecordingNumber", ImportCRRecordingNumber)
        res.Add("copyrightRecordLabel", ImportCRRecordLabel)
        res.Add("copyrightComposer", ImportCRComposer)
        res.Add("copyrightPublisher", ImportCRPublisher)
        res.Add("copyrightCustom1", ImportCRCustom1)
        res.Add("copyrightCustom2", ImportCRCustom2)
        res.Add("copyrightCustom3", ImportCRCustom3)
        res.Add("copyrightISRC", ImportCRISRC)
        res.Add("copyrightLicense", ImportCRLicense)
        res.Add("copyrightLyricist", ImportCRLyricist)
        res.Add("copyrightPromoter", ImportCRPromoter)
        ' All 32 keys are distinct, so no Add here can hit a duplicate-key exception.
        res.Add("itemType", ImportItemType)
        res.Add("category", ImportCategory)
        res.Add("type", ImportType)
        res.Add("gender", ImportGender)
        res.Add("era", ImportEra)
        res.Add("stylesAsTags", ImportStylesAsTags)
        res.Add("characteristics", ImportCharacteristics)
        res.Add("hourRestrictions", ImportHourRestrictions)
        res.Add("throwDepth", ImportThrowDepth)
        res.Add("linkFollowedByAttributes", ImportLinkFollowedByAttributes)
        ' The caller owns the result. Later flag changes on this instance leave a dictionary
        ' already returned unchanged.
        Return res
    End Function

End Class
