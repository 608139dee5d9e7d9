' Backs a dialog that lets the user pick an audio format's type, sample rate and bit rate,
' exposing bindable lists and editability flags through INotifyPropertyChanged. Assigning
' AudioFormat stores the result of GetCopy, then refills the valid sample rates and bit rates from
' MultimediaApi. Changing the format type refills both lists again, and SampleRate or Channels
' changes raised by the held format refill the bit rates. Two guard flags stop these refills from
' feeding back: one keeps list rebinding from overwriting the format's bit rate, the other hides a
' temporary zero sample rate. SetSectionFlags and SetAllowedFormatTypes restrict what can be
' edited and chosen.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows
Imports GaldeLio.Common6.WPF
Imports Telerik.Windows.Controls.Input
Imports Telerik.Windows.Controls

Partial Friend Class ChooseAudioFormatWindow
    Implements INotifyPropertyChanged

    ' This event is implements INotifyPropertyChanged
    Public Shadows Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' True only while a new bit-rate list is being assigned, so a selection pushed back by the
    ''' rebinding is kept in SelectedBitRate without being written into the held format.
    ''' </summary>
    Private Property _UpdatingBitRate As Boolean

    ' Notifies those bound to property-changed events that the supplied property has changed
    Protected Friend Overloads Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Bit flags from AudioFormat; each Can* property tests one bit, and FF_ALL is used until
    ''' SetSectionFlags is called.
    ''' </summary>
    Private _FormatChooserSectionFlags As AudioFormat.FormatChooserSectionEnum = AudioFormat.FormatChooserSectionEnum.FF_ALL

    Friend Sub SetSectionFlags(ByVal flags As AudioFormat.FormatChooserSectionEnum)
        Me._FormatChooserSectionFlags = flags
        ' The Can* properties are computed, so bindings only re-read them when told explicitly.
        NotifyPropertyChanged("CanEditChannels")
        NotifyPropertyChanged("CanEditBitRate")
        NotifyPropertyChanged("CanEditSampleRate")
    End Sub

    Public ReadOnly Property CanEditChannels As Boolean
        Get
            Return (Me._FormatChooserSectionFlags And AudioFormat.FormatChooserSectionEnum.FF_CHANNELSELECTION) <> 0
        End Get
    End Property

    Public ReadOnly Property CanEditBitRate As Boolean
        Get
            Return (Me._FormatChooserSectionFlags And AudioFormat.FormatChooserSectionEnum.FF_BITRATESELECTION) <> 0
        End Get
    End Property

    Public ReadOnly Property CanEditSampleRate As Boolean
        Get
            ' WMA never allows sample-rate editing, whatever the flags say; the AudioFormatType
            ' setter re-notifies this property for that reason.
            If (AudioFormatType = AudioFormat.FormatTypeEnum.Wma) Then Return False
            Return (Me._FormatChooserSectionFlags And AudioFormat.FormatChooserSectionEnum.FF_SAMPLERATESELECTION) <> 0
        End Get
    End Property

    Private _AllowedFormatTypes As AudioFormat.FormatTypeEnum

    Public Sub SetAllowedFormatTypes(value As AudioFormat.FormatTypeEnum)
        _AllowedFormatTypes = value
        ' Zero means no restriction, so every format type is offered.
        If _AllowedFormatTypes = 0 Then _AllowedFormatTypes = AudioFormat.FormatTypeEnum.All

        Dim formats As New ObservableCollection(Of EnumComboItem)
        ' Distinct drops repeated values when several enum names share one value; All is skipped,
        ' and each remaining type whose bit is set becomes one entry, in enum order. For example,
        ' allowed = Mp3 Or Wma yields exactly those two entries.
        For Each v As AudioFormat.FormatTypeEnum In [Enum].GetValues(GetType(AudioFormat.FormatTypeEnum)).Cast(Of AudioFormat.FormatTypeEnum).Distinct
            If v <> AudioFormat.FormatTypeEnum.All And (_AllowedFormatTypes And v) <> 0 Then
                formats.Add(New EnumComboItem(v))
            End If
        Next
        AllowedFormats = formats
    End Sub

    Private _AllowedFormats As ObservableCollection(Of EnumComboItem)
    Public Property AllowedFormats As ObservableCollection(Of EnumComboItem)
        Get
            Return _AllowedFormats
        End Get
        Set(ByVal value As ObservableCollection(Of EnumComboItem))
            ' A freshly built collection is never equal to the old one, so each refill raises a
            ' change and rebinds the selector; the two other list properties behave the same way.
            If (_AllowedFormats Is Nothing OrElse Not _AllowedFormats.Equals(value)) Then
                _AllowedFormats = value
                NotifyPropertyChanged("AllowedFormats")
            End If
        End Set
    End Property

    Public Property AudioFormatType As AudioFormat.FormatTypeEnum
        Get
            ' Mp3 is reported until a format has been assigned.
            If _AudioFormat Is Nothing Then Return AudioFormat.FormatTypeEnum.Mp3
            Return _AudioFormat.FormatType
        End Get
        Set(value As AudioFormat.FormatTypeEnum)
            ' Without a format yet, a new one is created first so there is a format to change.
            If _AudioFormat Is Nothing Then Me.AudioFormat = Nothing
            If Not _AudioFormat.FormatType.Equals(value) Then
                _AudioFormat.FormatType = value
                ' Sample rates are refilled before bit rates because the valid bit rates are
                ' looked up from the updated format.
                FillSampleRates()
                FillBitrates()
                NotifyPropertyChanged("CanEditSampleRate")
                NotifyPropertyChanged("AudioFormatType")
            End If
        End Set
    End Property

    Private _AllowedBitRates As ObservableCollection(Of EnumComboItem)
    Public Property AllowedBitRates As ObservableCollection(Of EnumComboItem)
        Get
            Return _AllowedBitRates
        End Get
        Set(ByVal value As ObservableCollection(Of EnumComboItem))
            If (_AllowedBitRates Is Nothing OrElse Not _AllowedBitRates.Equals(value)) Then
                _AllowedBitRates = value
                NotifyPropertyChanged("AllowedBitRates")
            End If
        End Set
    End Property

    Private Sub FillBitrates()
        If _AudioFormat Is Nothing Then Return
        Dim list As New ObservableCollection(Of EnumComboItem)
        With _AudioFormat
            For Each v As AudioFormat.BitRateEnum In MultimediaApi.GetValidBitrates(_AudioFormat)
                list.Add(New EnumComboItem(v))
            Next
            ' Replacing the list can make the bound selector push a value back into
            ' SelectedBitRate; the flag keeps that value out of the format's BitRate.
            _UpdatingBitRate = True
            AllowedBitRates = list
            _UpdatingBitRate = False
            If .HasBitRate Then
                ' try to find the bitrate that the requested format provides
                Dim found As Boolean = False
                ' Any exception during the search is swallowed and treated as not found.
                Try
                    For Each v As EnumComboItem In list
                        If Val(v.EnumValue).Equals(.BitRate) Then
                            Me.SelectedBitRate = .BitRate
                            found = True
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
                If Not found Then
                    ' No match falls back to 256 Kbps for WMA and otherwise to the last valid
                    ' entry, which needs the list to have at least one item. These assignments run
                    ' outside the guard, so they do set the format's BitRate.
                    Select Case AudioFormatType
                        Case AudioFormat.FormatTypeEnum.Wma
                            Me.SelectedBitRate = AudioFormat.BitRateEnum.Br256Kbps
                        Case Else
                            Me.SelectedBitRate = list.Last.EnumValue
                    End Select
                End If
            End If
        End With
    End Sub

    Private _AllowedSampleRates As ObservableCollection(Of EnumComboItem)
    Public Property AllowedSampleRates As ObservableCollection(Of EnumComboItem)
        Get
            Return _AllowedSampleRates
        End Get
        Set(ByVal value As ObservableCollection(Of EnumComboItem))
            If (_AllowedSampleRates Is Nothing OrElse Not _AllowedSampleRates.Equals(value)) Then
                _AllowedSampleRates = value
                NotifyPropertyChanged("AllowedSampleRates")
            End If
        End Set
    End Property

    Private Sub FillSampleRates()
        If _AudioFormat Is Nothing Then Return
        Dim sampleRate = _AudioFormat.SampleRate
        Dim list As New ObservableCollection(Of EnumComboItem)
        For Each s As AudioFormat.SamplerateEnum In MultimediaApi.GetValidSampleRates(_AudioFormat)
            list.Add(New EnumComboItem(s))
        Next
        AllowedSampleRates = list
        'work around to rebuild ItemsSource binding of editvalue.
        _ResettingSampleRate = True
        AudioFormat.SampleRate = 0
        _ResettingSampleRate = False
        AudioFormat.SampleRate = sampleRate
    End Sub

    Private WithEvents _AudioFormat As AudioFormat
    Private _ResettingSampleRate As Boolean

    Public Property AudioFormat As AudioFormat
        Get
            Return _AudioFormat
        End Get
        Set(value As AudioFormat)
            ' Nothing creates a new default AudioFormat, which is how the AudioFormatType setter
            ' obtains a format to change.
            _AudioFormat = If(value Is Nothing, New AudioFormat, value.GetCopy())
            NotifyPropertyChanged("AudioFormatType")
            FillSampleRates()
            FillBitrates()
            NotifyPropertyChanged("AudioFormat")
        End Set
    End Property

    ''' <summary>
    ''' Refills bit rates whenever the held format reports a SampleRate or Channels change, compared
    ''' case-insensitively, since the valid bit rates depend on the format. BitRate changes are not
    ''' handled, so selecting a bit rate does not loop back here.
    ''' </summary>
    Private Sub _AudioFormat_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _AudioFormat.PropertyChanged
        ' The temporary zero rate set while refilling sample rates is not a real change.
        If _ResettingSampleRate Then Return
        If e.PropertyName.Equals("SampleRate", StringComparison.InvariantCultureIgnoreCase) Or _
           e.PropertyName.Equals("Channels", StringComparison.InvariantCultureIgnoreCase) Then
            FillBitrates()
        End If
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        ' Setting DialogResult closes a window shown with ShowDialog and makes that call return
        ' True.
        Me.DialogResult = True
    End Sub

    Private Sub ChooseAudioFormatWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        HelperWpf.SetFrameworkElementCulture(Me)
    End Sub

    Private _SelectedBitrate As AudioFormat.BitRateEnum
    Public Property SelectedBitRate As AudioFormat.BitRateEnum
        Get
            Return _SelectedBitrate
        End Get
        Set(value As AudioFormat.BitRateEnum)
            ' Requires a format to have been assigned, since the value is written straight into it
            ' unless a bit-rate list is being rebound.
            _SelectedBitrate = value
            If Not _UpdatingBitRate Then
                _AudioFormat.BitRate = _SelectedBitrate
            End If
            NotifyPropertyChanged("SelectedBitRate")
        End Set
    End Property
End Class
