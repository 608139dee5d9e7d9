' Represents a status line assignment that reports whether a numbered favourite has an item
' selected, pairing a favourite index with a HasItem or IsEmpty display state. Display is exposed
' both as the enum and, through DisplayValue, as its integer value, and the Display setter raises
' change notifications for both. The Xml property writes display and favouriteIndex elements under
' a favouriteStatus root and reads them back. IsSame, ToString and IsValid use the same two
' settings.
Imports System.Xml.Linq
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.Hardware

Namespace Hardware

    ''' <summary>
    ''' Favourite Status
    ''' </summary>
    Public Class FavouriteStatus
        Inherits LineAssignmentStatusBase

#Region "Properties"

        Public Overrides ReadOnly Property AssignmentType As HardwareManagerBase.LineAssignmentTypeEnum
            Get
                Return HardwareManagerBase.LineAssignmentTypeEnum.FavouriteStatus
            End Get
        End Property

        Private _FavouriteIndex As Integer = 1
        ''' <summary>
        ''' Gets or sets the favourite index.
        ''' </summary>
        ''' <value>The favourite index.</value>
        ''' <returns>The favourite index.</returns>
        Public Property FavouriteIndex As Integer
            Get
                Return _FavouriteIndex
            End Get
            Set
                If Not _FavouriteIndex.Equals(Value) Then
                    _FavouriteIndex = Value
                    NotifyPropertyChanged("FavouriteIndex")
                End If
            End Set
        End Property

        Private _Display As DisplayEnum = DisplayEnum.HasItem
        ''' <summary>
        ''' Gets or sets if the favourite has an item selected.
        ''' </summary>
        ''' <value>The favourite has an item selected</value>
        ''' <returns>The favourite has an item selected.</returns>
        Public Property Display As DisplayEnum
            Get
                Return _Display
            End Get
            Set
                If Not _Display.Equals(Value) Then
                    _Display = Value
                    NotifyPropertyChanged("Display")

                    ' Also notify display value.
                    NotifyPropertyChanged("DisplayValue")
                End If
            End Set
        End Property

#End Region

#Region "LineAssignmentStatusBase"

        Public Overrides ReadOnly Property DisplayValue As Integer
            Get
                ' Returns the enum's underlying integer. HasItem gives 0 and IsEmpty gives 1,
                ' since neither member has an explicit value.
                Return _Display
            End Get
        End Property

#End Region

#Region "Overrides"

        Public Overrides Property Xml As XElement
            Get
                Dim root As New XElement("favouriteStatus")
                Dim xDisplay As New XElement("display")
                ' Adding an enum to an XElement stores its ToString text, so the element holds a
                ' member name such as HasItem, which the setter's TryParse reads back.
                xDisplay.Add(Display)
                root.Add(xDisplay)
                Dim xFavouriteIndex As New XElement("favouriteIndex")
                xFavouriteIndex.Add(FavouriteIndex)
                root.Add(xFavouriteIndex)

                Return root
            End Get
            Set(ByVal value As XElement)
                ' Searches all descendants and takes the first display element. The parse ignores
                ' case and accepts names or numeric strings.
                Dim xDisplay = (From x In value.Descendants("display")).FirstOrDefault()
                If (xDisplay IsNot Nothing) Then
                    Dim parsedDisplay As DisplayEnum = Display
                    [Enum].TryParse(xDisplay.Value, True, parsedDisplay)
                    Display = parsedDisplay
                End If
                Dim xFavouriteIndex = (From x In value.Descendants("favouriteIndex")).FirstOrDefault()
                If (xFavouriteIndex IsNot Nothing) Then
                    ' Only a positive index is applied, so a stored 0 or -2 leaves FavouriteIndex
                    ' at its current value. Text that is not numeric makes CInt throw.
                    If CInt(xFavouriteIndex.Value) > 0 Then
                        FavouriteIndex = CInt(xFavouriteIndex.Value)
                    End If
                End If
            End Set
        End Property

#End Region

#Region "Implementation"

        Public Overrides Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean
            ' The type check guards the implicit cast. Both Display and FavouriteIndex must match,
            ' and And evaluates both comparisons.
            If assignment.AssignmentType = AssignmentType Then
                Dim t As FavouriteStatus = assignment
                Return t.Display = Display And t.FavouriteIndex = FavouriteIndex
            Else
                Return False
            End If
        End Function

#End Region

#Region "Initialise"

        ''' <summary>
        ''' As the only constructor, it gives every instance an explicit display state and index,
        ''' and the Xml setter then updates an existing instance.
        ''' </summary>
        Public Sub New(ByVal display As DisplayEnum, ByVal favouriteIndex As Integer)
            ' Initialise settings.
            Me.Display = display
            Me.FavouriteIndex = favouriteIndex
        End Sub

#End Region

#Region "UI"

        Public Overrides Function ToString() As String
            ' The template receives the index first and the Description of Display second.
            Return String.Format(MyriadDatabaseCore6.My.Resources.FavouritesResources.Favourite01Text,
                                 Me.FavouriteIndex,
                                 EnumDescription(Me.Display))
        End Function

#End Region

#Region "Validation"

        Public Overrides ReadOnly Property IsValid As Boolean
            Get
                ' Any integer cast to DisplayEnum other than 0 or 1 fails this check.
                Return [Enum].IsDefined(GetType(DisplayEnum), Display)
            End Get
        End Property

#End Region

#Region "Definitions"

        Public Enum DisplayEnum
            ''' <summary>
            ''' The favourite has an item selected.
            ''' </summary>
            HasItem
            ''' <summary>
            ''' The favourite has no item selected.
            ''' </summary>
            IsEmpty
        End Enum

#End Region

    End Class

End Namespace
