' Holds the editable settings of a news database and lets a bound view follow changes through
' INotifyPropertyChanged. Almost every property wraps a private backing field. Its setter stores
' the new value and calls NotifyPropertyChanged only when the value differs from the current one.
' Listeners therefore hear about replaced values, but not about in-place edits to the lists and
' objects the getters return. MarkHighlightWords is the one piece of logic: it reads
' HighlightWords and the two per-instance marker strings, then rewrites a caller's text so that
' each matched word is wrapped in a coloured HTML span.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows.Media
Imports GaldeLio.Common6
Imports Newtonsoft.Json
Namespace News.Database
Public Class NewsDatabaseSettings
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given name; each setter passes its own property name as a
    ''' string literal, so renaming a property means changing that string too, or bound views stop
    ''' updating.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Random marker text, new for each instance, that MarkHighlightWords inserts in place of the
    ''' span tags while it loops over the words; the real tags go in only after the loop, so a
    ''' highlight word such as span or color is never matched inside a tag added for an earlier
    ''' word.
    ''' </summary>
    Private SPAN_START_GUID As String = Guid.NewGuid.ToString()
    ''' <summary>
    ''' Closing counterpart of SPAN_START_GUID; it is a separate GUID so the two markers can be
    ''' replaced independently at the end of MarkHighlightWords.
    ''' </summary>
    Private SPAN_END_GUID As String = Guid.NewGuid.ToString()

    ''' <summary>
    ''' Choices for TwitterPostField; the Description attributes hold display text, and None is 0,
    ''' the value an uninitialised field of this type has.
    ''' </summary>
    Public Enum TwitterPostFieldEnum
        <Description("None")>
        None = 0

        <Description("Title")>
        Title = 1

        <Description("Web Title")>
        WebTitle = 2

        <Description("Web Subtitle")>
        WebSubTitle = 3

        <Description("Web Body Short")>
        WebBodyShort = 4
    End Enum

    ''' <summary>
    ''' Plain public fields rather than properties, so changing them raises no PropertyChanged
    ''' event; ReadWordsPerMinute defaults to 200.
    ''' </summary>
    Public ReadWordsPerMinute As Integer = 200
    ''' <summary>
    ''' Starts at DateTime.MinValue, the earliest representable date, so any real timestamp compares
    ''' later than it.
    ''' </summary>
    Public HighlightWordsLastRead As DateTime = DateTime.MinValue

    Private _WarnForAudioInCaptureRange As Boolean = True
    Public Property WarnForAudioInCaptureRange As Boolean
        Get
            Return _WarnForAudioInCaptureRange
        End Get
        Set(value As Boolean)
            ' Value comparison: assigning the value already held, e.g. True when it is True, skips
            ' both the store and the event; every Boolean, Integer and enum setter below repeats
            ' this pattern.
            If Not _WarnForAudioInCaptureRange.Equals(value) Then
                _WarnForAudioInCaptureRange = value
                NotifyPropertyChanged("WarnForAudioInCaptureRange")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both capture-range bounds default to 0, so the default range starts and ends at the same
    ''' value.
    ''' </summary>
    Private _AudioCaptureRangeStart As Integer = 0
    Public Property AudioCaptureRangeStart As Integer
        Get
            Return _AudioCaptureRangeStart
        End Get
        Set(value As Integer)
            If Not _AudioCaptureRangeStart.Equals(value) Then
                _AudioCaptureRangeStart = value
                NotifyPropertyChanged("AudioCaptureRangeStart")
            End If
        End Set
    End Property

    Private _AudioCaptureRangeEnd As Integer = 0
    Public Property AudioCaptureRangeEnd As Integer
        Get
            Return _AudioCaptureRangeEnd
        End Get
        Set(value As Integer)
            If Not _AudioCaptureRangeEnd.Equals(value) Then
                _AudioCaptureRangeEnd = value
                NotifyPropertyChanged("AudioCaptureRangeEnd")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The archive range defaults to 9900 through 9999; start and end are separate properties, and
    ''' nothing in either setter compares one with the other.
    ''' </summary>
    Private _ArchiveAudioRangeStart As Integer = 9900
    Public Property ArchiveAudioRangeStart As Integer
        Get
            Return _ArchiveAudioRangeStart
        End Get
        Set(value As Integer)
            If Not _ArchiveAudioRangeStart.Equals(value) Then
                _ArchiveAudioRangeStart = value
                NotifyPropertyChanged("ArchiveAudioRangeStart")
            End If
        End Set
    End Property

    Private _ArchiveAudioRangeEnd As Integer = 9999
    Public Property ArchiveAudioRangeEnd As Integer
        Get
            Return _ArchiveAudioRangeEnd
        End Get
        Set(value As Integer)
            If Not _ArchiveAudioRangeEnd.Equals(value) Then
                _ArchiveAudioRangeEnd = value
                NotifyPropertyChanged("ArchiveAudioRangeEnd")
            End If
        End Set
    End Property

    Private _UpdateStoriesWithAudioChanges As Boolean = True
    Public Property UpdateStoriesWithAudioChanges As Boolean
        Get
            Return _UpdateStoriesWithAudioChanges
        End Get
        Set(value As Boolean)
            If Not _UpdateStoriesWithAudioChanges.Equals(value) Then
                _UpdateStoriesWithAudioChanges = value
                NotifyPropertyChanged("UpdateStoriesWithAudioChanges")
            End If
        End Set
    End Property

    ''' <summary>
    ''' No initializer, so this starts False; the same holds for every Boolean here without one,
    ''' such as AlwaysCreatePeakFiles and UpdateAudioWithStoryDetails.
    ''' </summary>
    Private _UseHighRateAudio As Boolean
    Public Property UseHighRateAudio As Boolean
        Get
            Return _UseHighRateAudio
        End Get
        Set(value As Boolean)
            If Not _UseHighRateAudio.Equals(value) Then
                _UseHighRateAudio = value
                NotifyPropertyChanged("UseHighRateAudio")
            End If
        End Set
    End Property

    Private _AlwaysCreatePeakFiles As Boolean
    Public Property AlwaysCreatePeakFiles As Boolean
        Get
            Return _AlwaysCreatePeakFiles
        End Get
        Set(value As Boolean)
            If Not _AlwaysCreatePeakFiles.Equals(value) Then
                _AlwaysCreatePeakFiles = value
                NotifyPropertyChanged("AlwaysCreatePeakFiles")
            End If
        End Set
    End Property

    Private _DeleteStoryAudio As Boolean = True
    Public Property DeleteStoryAudio As Boolean
        Get
            Return _DeleteStoryAudio
        End Get
        Set(value As Boolean)
            If Not _DeleteStoryAudio.Equals(value) Then
                _DeleteStoryAudio = value
                NotifyPropertyChanged("DeleteStoryAudio")
            End If
        End Set
    End Property

    Private _UpdateAudioWithStoryDetails As Boolean
    Public Property UpdateAudioWithStoryDetails As Boolean
        Get
            Return _UpdateAudioWithStoryDetails
        End Get
        Set(value As Boolean)
            If Not _UpdateAudioWithStoryDetails.Equals(value) Then
                _UpdateAudioWithStoryDetails = value
                NotifyPropertyChanged("UpdateAudioWithStoryDetails")
            End If
        End Set
    End Property

    Private _HtmlTemplateFiles As List(Of String) = New List(Of String)
    Public Property HtmlTemplateFiles As List(Of String)
        Get
            Return _HtmlTemplateFiles
        End Get

        Set(value As List(Of String))
            ' List(Of T) does not override Equals, so this is a reference check. Assigning the
            ' same instance raises nothing, while a new list with identical contents still raises.
            ' While the field is Nothing, any assignment, even Nothing, stores and raises. Items
            ' added or removed through the getter raise nothing.
            If _HtmlTemplateFiles Is Nothing OrElse Not _HtmlTemplateFiles.Equals(value) Then
                _HtmlTemplateFiles = value
                NotifyPropertyChanged("HtmlTemplateFiles")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The category lists start empty rather than Nothing, so callers can enumerate them before
    ''' anything is assigned.
    ''' </summary>
    Private _StoryCategories As List(Of Category) = New List(Of Category)
    Public Property StoryCategories As List(Of Category)
        Get
            Return _StoryCategories
        End Get

        Set(value As List(Of Category))
            If _StoryCategories Is Nothing OrElse Not _StoryCategories.Equals(value) Then
                _StoryCategories = value
                NotifyPropertyChanged("StoryCategories")
            End If
        End Set
    End Property

    Private _StoryPriorities As List(Of Category) = New List(Of Category)
    Public Property StoryPriorities As List(Of Category)
        Get
            Return _StoryPriorities
        End Get

        Set(value As List(Of Category))
            If _StoryPriorities Is Nothing OrElse Not _StoryPriorities.Equals(value) Then
                _StoryPriorities = value
                NotifyPropertyChanged("StoryPriorities")
            End If
        End Set
    End Property


    Private _BulletinCategories As List(Of Category) = New List(Of Category)
    Public Property BulletinCategories As List(Of Category)
        Get
            Return _BulletinCategories
        End Get

        Set(value As List(Of Category))
            If _BulletinCategories Is Nothing OrElse Not _BulletinCategories.Equals(value) Then
                _BulletinCategories = value
                NotifyPropertyChanged("BulletinCategories")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nested settings object; its one property has no As clause, so it is typed Object and accepts
    ''' any value.
    ''' </summary>
    Public Class BulletinSettings
        Public Property AnywhereBulletinReaderUseHighRateAudio
    End Class

    ''' <summary>
    ''' Starts as a new BulletinSettings, so Bulletins is not Nothing by default.
    ''' </summary>
    Private _Bulletins As New BulletinSettings
    Public Property Bulletins As BulletinSettings
        Get
            Return _Bulletins
        End Get

        Set(value As BulletinSettings)
            ' BulletinSettings does not override Equals, so replacing it with a new instance
            ' holding the same value still raises Bulletins.
            If _Bulletins Is Nothing OrElse Not _Bulletins.Equals(value) Then
                _Bulletins = value
                NotifyPropertyChanged("Bulletins")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other list properties this has no initializer and is Nothing until assigned, so
    ''' readers must handle Nothing; the first assignment always raises because of the Is Nothing
    ''' branch.
    ''' </summary>
    Private _Destinations As List(Of Category)
    Public Property Destinations As List(Of Category)
        Get
            Return _Destinations
        End Get

        Set(value As List(Of Category))
            If _Destinations Is Nothing OrElse Not _Destinations.Equals(value) Then
                _Destinations = value
                NotifyPropertyChanged("Destinations")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Also Nothing until first assigned, with the same reference comparison in the setter as the
    ''' other lists.
    ''' </summary>
    Private _SendToLocations As List(Of SendTo.SendToLocation)
    Public Property SendToLocations As List(Of SendTo.SendToLocation)
        Get
            Return _SendToLocations
        End Get

        Set(value As List(Of SendTo.SendToLocation))
            If _SendToLocations Is Nothing OrElse Not _SendToLocations.Equals(value) Then
                _SendToLocations = value
                NotifyPropertyChanged("SendToLocations")
            End If
        End Set
    End Property

    Private _WarnBodyNotWebBodyChanged As Boolean = True
    Public Property WarnBodyNotWebBodyChanged As Boolean
        Get
            Return _WarnBodyNotWebBodyChanged
        End Get
        Set(value As Boolean)
            If Not _WarnBodyNotWebBodyChanged.Equals(value) Then
                _WarnBodyNotWebBodyChanged = value
                NotifyPropertyChanged("WarnBodyNotWebBodyChanged")
            End If
        End Set
    End Property

    Private _WarnTitleNotWebTitleChanged As Boolean = True
    Public Property WarnTitleNotWebTitleChanged As Boolean
        Get
            Return _WarnTitleNotWebTitleChanged
        End Get
        Set(value As Boolean)
            If Not _WarnTitleNotWebTitleChanged.Equals(value) Then
                _WarnTitleNotWebTitleChanged = value
                NotifyPropertyChanged("WarnTitleNotWebTitleChanged")
            End If
        End Set
    End Property

    Private _WarnNoBody As Boolean = True
    Public Property WarnNoBody As Boolean
        Get
            Return _WarnNoBody
        End Get
        Set(value As Boolean)
            If Not _WarnNoBody.Equals(value) Then
                _WarnNoBody = value
                NotifyPropertyChanged("WarnNoBody")
            End If
        End Set
    End Property

    Private _WarnNoWebBody As Boolean
    Public Property WarnNoWebBody As Boolean
        Get
            Return _WarnNoWebBody
        End Get
        Set(value As Boolean)
            If Not _WarnNoWebBody.Equals(value) Then
                _WarnNoWebBody = value
                NotifyPropertyChanged("WarnNoWebBody")
            End If
        End Set
    End Property

    Private _WarnNoWebShortBody As Boolean
    Public Property WarnNoWebShortBody As Boolean
        Get
            Return _WarnNoWebShortBody
        End Get
        Set(value As Boolean)
            If Not _WarnNoWebShortBody.Equals(value) Then
                _WarnNoWebShortBody = value
                NotifyPropertyChanged("WarnNoWebShortBody")
            End If
        End Set
    End Property

    Private _WarnNoWebTitle As Boolean
    Public Property WarnNoWebTitle As Boolean
        Get
            Return _WarnNoWebTitle
        End Get
        Set(value As Boolean)
            If Not _WarnNoWebTitle.Equals(value) Then
                _WarnNoWebTitle = value
                NotifyPropertyChanged("WarnNoWebTitle")
            End If
        End Set
    End Property

    Private _WarnNoWebSubTitle As Boolean
    Public Property WarnNoWebSubTitle As Boolean
        Get
            Return _WarnNoWebSubTitle
        End Get
        Set(value As Boolean)
            If Not _WarnNoWebSubTitle.Equals(value) Then
                _WarnNoWebSubTitle = value
                NotifyPropertyChanged("WarnNoWebSubTitle")
            End If
        End Set
    End Property

    Private _WarnNoAudioOutCue As Boolean = True
    Public Property WarnNoAudioOutCue As Boolean
        Get
            Return _WarnNoAudioOutCue
        End Get
        Set(value As Boolean)
            If Not _WarnNoAudioOutCue.Equals(value) Then
                _WarnNoAudioOutCue = value
                NotifyPropertyChanged("WarnNoAudioOutCue")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The four web title and subtitle character counts default to 0; no code in this class relates
    ''' a warn count to its limit count.
    ''' </summary>
    Private _WebTitleWarnChars As Integer
    Public Property WebTitleWarnChars As Integer
        Get
            Return _WebTitleWarnChars
        End Get
        Set(value As Integer)
            If Not _WebTitleWarnChars.Equals(value) Then
                _WebTitleWarnChars = value
                NotifyPropertyChanged("WebTitleWarnChars")
            End If
        End Set
    End Property


    Private _WebTitleLimitChars As Integer
    Public Property WebTitleLimitChars As Integer
        Get
            Return _WebTitleLimitChars
        End Get
        Set(value As Integer)
            If Not _WebTitleLimitChars.Equals(value) Then
                _WebTitleLimitChars = value
                NotifyPropertyChanged("WebTitleLimitChars")
            End If
        End Set
    End Property


    Private _WebSubTitleWarnChars As Integer
    Public Property WebSubTitleWarnChars As Integer
        Get
            Return _WebSubTitleWarnChars
        End Get
        Set(value As Integer)
            If Not _WebSubTitleWarnChars.Equals(value) Then
                _WebSubTitleWarnChars = value
                NotifyPropertyChanged("WebSubTitleWarnChars")
            End If
        End Set
    End Property


    Private _WebSubTitleLimitChars As Integer
    Public Property WebSubTitleLimitChars As Integer
        Get
            Return _WebSubTitleLimitChars
        End Get
        Set(value As Integer)
            If Not _WebSubTitleLimitChars.Equals(value) Then
                _WebSubTitleLimitChars = value
                NotifyPropertyChanged("WebSubTitleLimitChars")
            End If
        End Set
    End Property


    Private _StoriesShowUsed As Boolean
    Public Property StoriesShowUsed As Boolean
        Get
            Return _StoriesShowUsed
        End Get
        Set(value As Boolean)
            If Not _StoriesShowUsed.Equals(value) Then
                _StoriesShowUsed = value
                NotifyPropertyChanged("StoriesShowUsed")
            End If
        End Set
    End Property


    Private _TwitterUsername As String
    Public Property TwitterUsername As String
        Get
            Return _TwitterUsername
        End Get

        Set(value As String)
            ' String.Equals compares text ordinally, so an equal but separate string raises
            ' nothing. While the field is Nothing, any assignment raises. Assigning Nothing over a
            ' non-Nothing value also raises, because Equals(Nothing) is False.
            If _TwitterUsername Is Nothing OrElse Not _TwitterUsername.Equals(value) Then
                _TwitterUsername = value
                NotifyPropertyChanged("TwitterUsername")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to WebTitle rather than None, so a new settings object already has a field
    ''' selected.
    ''' </summary>
    Private _TwitterPostField As TwitterPostFieldEnum = TwitterPostFieldEnum.WebTitle
    Public Property TwitterPostField As TwitterPostFieldEnum
        Get
            Return _TwitterPostField
        End Get

        Set(value As TwitterPostFieldEnum)
            If Not _TwitterPostField.Equals(value) Then
                _TwitterPostField = value
                NotifyPropertyChanged("TwitterPostField")
            End If
        End Set
    End Property

    Private _TwitterPrefix As String
    Public Property TwitterPrefix As String
        Get
            Return _TwitterPrefix
        End Get

        Set(value As String)
            If _TwitterPrefix Is Nothing OrElse Not _TwitterPrefix.Equals(value) Then
                _TwitterPrefix = value
                NotifyPropertyChanged("TwitterPrefix")
            End If
        End Set
    End Property

    Private _TwitterSuffix As String
    Public Property TwitterSuffix As String
        Get
            Return _TwitterSuffix
        End Get

        Set(value As String)
            If _TwitterSuffix Is Nothing OrElse Not _TwitterSuffix.Equals(value) Then
                _TwitterSuffix = value
                NotifyPropertyChanged("TwitterSuffix")
            End If
        End Set
    End Property

    Private _TwitterEnabled As Boolean
    Public Property TwitterEnabled As Boolean
        Get
            Return _TwitterEnabled
        End Get
        Set(value As Boolean)
            If Not _TwitterEnabled.Equals(value) Then
                _TwitterEnabled = value
                NotifyPropertyChanged("TwitterEnabled")
            End If
        End Set
    End Property


    Private _TwitterAccessToken As String
    Public Property TwitterAccessToken As String
        Get
            Return _TwitterAccessToken
        End Get

        Set(value As String)
            If _TwitterAccessToken Is Nothing OrElse Not _TwitterAccessToken.Equals(value) Then
                _TwitterAccessToken = value
                NotifyPropertyChanged("TwitterAccessToken")
            End If
        End Set
    End Property

    Private _TwitterAccessTokenSecret As String
    Public Property TwitterAccessTokenSecret As String
        Get
            Return _TwitterAccessTokenSecret
        End Get

        Set(value As String)
            If _TwitterAccessTokenSecret Is Nothing OrElse Not _TwitterAccessTokenSecret.Equals(value) Then
                _TwitterAccessTokenSecret = value
                NotifyPropertyChanged("TwitterAccessTokenSecret")
            End If
        End Set
    End Property


    ''' <summary>
    ''' True by default, unlike TwitterEnabled and FacebookEnabled, which start False.
    ''' </summary>
    Private _UseTwitterAppAuth As Boolean = True
    Public Property UseTwitterAppAuth As Boolean
        Get
            Return _UseTwitterAppAuth
        End Get
        Set(value As Boolean)
            If Not _UseTwitterAppAuth.Equals(value) Then
                _UseTwitterAppAuth = value
                NotifyPropertyChanged("UseTwitterAppAuth")
            End If
        End Set
    End Property


    Private _FacebookEnabled As Boolean
    Public Property FacebookEnabled As Boolean
        Get
            Return _FacebookEnabled
        End Get
        Set(value As Boolean)
            If Not _FacebookEnabled.Equals(value) Then
                _FacebookEnabled = value
                NotifyPropertyChanged("FacebookEnabled")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Default body font is Tahoma, black, not bold, italic or underlined, size 12. HtmlFont does
    ''' not override Equals, so the setter raises for any different instance, even one with
    ''' identical settings. Changes made to the font's own properties through the getter raise
    ''' nothing here.
    ''' </summary>
    Private _StoryBodyFont As HtmlFont = New HtmlFont("Tahoma", Colors.Black, False, False, False, 12)
    Public Property StoryBodyFont As HtmlFont
        Get
            Return _StoryBodyFont
        End Get

        Set(value As HtmlFont)
            If _StoryBodyFont Is Nothing OrElse Not _StoryBodyFont.Equals(value) Then
                _StoryBodyFont = value
                NotifyPropertyChanged("StoryBodyFont")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default highlight font differs from the body font only in being white and bold.
    ''' </summary>
    Private _StoryHighlightFont As HtmlFont = New HtmlFont("Tahoma", Colors.White, True, False, False, 12)
    Public Property StoryHighlightFont As HtmlFont
        Get
            Return _StoryHighlightFont
        End Get

        Set(value As HtmlFont)
            If _StoryHighlightFont Is Nothing OrElse Not _StoryHighlightFont.Equals(value) Then
                _StoryHighlightFont = value
                NotifyPropertyChanged("StoryHighlightFont")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts empty so MarkHighlightWords and HighlightWordsDisplay can run before any words are
    ''' set.
    ''' </summary>
    Private _HighlightWords As List(Of String) = New List(Of String)
    Public Property HighlightWords As List(Of String)
        Get
            Return _HighlightWords
        End Get

        Set(value As List(Of String))
            If _HighlightWords Is Nothing OrElse Not _HighlightWords.Equals(value) Then
                _HighlightWords = value
                NotifyPropertyChanged("HighlightWords")
                ' HighlightWordsDisplay is computed from this list, so its change is announced
                ' here too; a binding to it refreshes only when the whole list is replaced, not
                ' when items are added.
                NotifyPropertyChanged("HighlightWordsDisplay")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Joins the words with " | ", so {"fire", "flood"} gives "fire | flood" and an empty list
    ''' gives an empty string; ToArray is called directly, so HighlightWords must not be Nothing.
    ''' </summary>
    Public ReadOnly Property HighlightWordsDisplay As String
        Get
            Return Join(HighlightWords.ToArray, " | ")
        End Get
    End Property

    Private _AllowImages As Boolean = True
    Public Property AllowImages As Boolean
        Get
            Return _AllowImages
        End Get
        Set(value As Boolean)
            If Not _AllowImages.Equals(value) Then
                _AllowImages = value
                NotifyPropertyChanged("AllowImages")
            End If
        End Set
    End Property

    Private _RestrictMaxImages As Boolean
    Public Property RestrictMaxImages As Boolean
        Get
            Return _RestrictMaxImages
        End Get
        Set(value As Boolean)
            If Not _RestrictMaxImages.Equals(value) Then
                _RestrictMaxImages = value
                NotifyPropertyChanged("RestrictMaxImages")
            End If
        End Set
    End Property

    ''' <summary>
    ''' MaxImages, MaxImageWidth and MaxImageHeight keep their values whatever RestrictMaxImages or
    ''' RestrictImageSize is set to; this class does not link the flags to the limits.
    ''' </summary>
    Private _MaxImages As Integer = 3
    Public Property MaxImages As Integer
        Get
            Return _MaxImages
        End Get
        Set(value As Integer)
            If Not _MaxImages.Equals(value) Then
                _MaxImages = value
                NotifyPropertyChanged("MaxImages")
            End If
        End Set
    End Property

    Private _RestrictImageSize As Boolean
    Public Property RestrictImageSize As Boolean
        Get
            Return _RestrictImageSize
        End Get
        Set(value As Boolean)
            If Not _RestrictImageSize.Equals(value) Then
                _RestrictImageSize = value
                NotifyPropertyChanged("RestrictImageSize")
            End If
        End Set
    End Property

    Private _MaxImageWidth As Integer = 800
    Public Property MaxImageWidth As Integer
        Get
            Return _MaxImageWidth
        End Get
        Set(value As Integer)
            If Not _MaxImageWidth.Equals(value) Then
                _MaxImageWidth = value
                NotifyPropertyChanged("MaxImageWidth")
            End If
        End Set
    End Property

    Private _MaxImageHeight As Integer = 600
    Public Property MaxImageHeight As Integer
        Get
            Return _MaxImageHeight
        End Get
        Set(value As Integer)
            If Not _MaxImageHeight.Equals(value) Then
                _MaxImageHeight = value
                NotifyPropertyChanged("MaxImageHeight")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to -1 and is compared and stored like the other Integer settings.
    ''' </summary>
    Private _ImageBackColour As Integer = -1
    Public Property ImageBackColour As Integer
        Get
            Return _ImageBackColour
        End Get
        Set(value As Integer)
            If Not _ImageBackColour.Equals(value) Then
                _ImageBackColour = value
                NotifyPropertyChanged("ImageBackColour")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Wraps every match of each highlight word in text with an HTML span in the given color,
    ''' writes the result back through ByRef, and returns True when at least one match was found.
    ''' With empty or whitespace-only text, or an empty word list, it returns False and leaves text
    ''' as it was.
    ''' </summary>
    Public Function MarkHighlightWords(ByRef text As String, color As System.Windows.Media.Color) As Boolean
        If String.IsNullOrWhiteSpace(text) Then Return False
        If HighlightWords?.Any = False Then Return False
        ' String.Format fills {0:X6} at the end of the method with the colour's RGB value.
        Const SPAN_START_TAG As String = "<span style='color:#{0:X6}'>"
        Const SPAN_END_TAG As String = "</span>"
        ' Words are applied in list order, each to the text produced by the ones before it; a
        ' match is already split by marker text, so a later word such as firefighter cannot match
        ' across an earlier marked fire.
        For Each word In HighlightWords
            ' Case-insensitive, with a word boundary only before the word: fire matches Fire and
            ' the start of firefighters, but not campfire. Regex.Escape keeps characters such as .
            ' or + literal. A word starting with a non-word character, such as #news, needs a word
            ' character right before it, so it does not match after a space. An empty word matches
            ' at every word boundary and inserts empty marker pairs there.
            Dim pattern As String = "(?" & "i)" & "\b" & Regex.Escape(word)
            ' The evaluator keeps m.Value, the matched text in its original case, so with the word
            ' fire the text Fire alarm becomes start marker, Fire, end marker, then alarm.
            text = Regex.Replace(text, pattern, Function(m As Match) As String
                                                    Return SPAN_START_GUID & m.Value & SPAN_END_GUID
                                                End Function, RegexOptions.IgnoreCase)
        Next
        ' This has to run before the markers are replaced below, because afterwards they are gone;
        ' any start marker left in the text means at least one word matched.
        Dim retBool As Boolean = text.IndexOf(SPAN_START_GUID, StringComparison.InvariantCultureIgnoreCase) >= 0
        ' The alpha byte is masked off, so X6 writes the RGB value as six upper-case hex digits:
        ' 255 becomes "0000FF" and 16711680 becomes "FF0000".
        text = text.Replace(SPAN_START_GUID, String.Format(SPAN_START_TAG, HelperWpf.ToArgb(color) And &HFFFFFF))
        ' Each end marker was inserted together with a start marker, so after both replacements
        ' every opened span is closed.
        text = text.Replace(SPAN_END_GUID, SPAN_END_TAG)
        Return retBool

    End Function


End Class

End Namespace
