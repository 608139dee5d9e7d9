' Models a tree of story categories. CategoryBase supplies the reference, parent reference, sort
' key, description and an observable child collection that is kept sorted by description. Category
' adds display, expiry, script-file and icon settings, plus its own List of Category children that
' hides the base collection. Most Category setters go through NotifyEditedPropertyChanged, which
' marks IsEdited before raising the change, so callers can tell a category holds edits.
' AddCategory links a child by parent reference and gives it the next sort key, and
' GetSelfAndDescendants flattens a subtree with each parent before its children.
Namespace News.Database
    ''' <summary>
    ''' Class representing a source program category and subcat hierarchy
    ''' </summary>
    Public Class Category
        Inherits Database.CategoryBase

        Public Enum SortOrderEnum
            [Default] = 0
            Title = 1
        End Enum

        ''' <summary>
        ''' The category a new story starts in: the local stories root.
        ''' </summary>
        Public Const catStoryConversion As Integer = Enums.DefaultStoryCategoryKeyEnum.Local

        ''' <summary>
        ''' IsEdited is set first; that raises "IsEdited" only the first time. The named property's
        ''' notice is raised afterwards, so a listener already sees IsEdited as True.
        ''' </summary>
        Protected Friend Overloads Sub NotifyEditedPropertyChanged(propName As String)
            IsEdited = True
            MyBase.NotifyPropertyChanged(propName)
        End Sub

        ''' <summary>
        ''' Walks the Category list, not the base ObservableCollection, in pre-order. Example: a
        ''' root with children A (which has child A1) and B returns root, A, A1, B. The tree must
        ''' contain no cycle, or the recursion never ends.
        ''' </summary>
        Public Function GetSelfAndDescendants() As List(Of Category)
            Dim temp As New List(Of Category)
            temp.Add(Me)
            For Each catItem As Category In Categories
                temp.AddRange(catItem.GetSelfAndDescendants)
            Next
            Return temp
        End Function

        Private WithEvents _Categories As New List(Of Category)
        Public Overloads Property Categories As List(Of Category)
            Get
                Return _Categories
            End Get
            Set(value As List(Of Category))
                ' List Equals is reference equality, so assigning the list already held is ignored
                ' entirely.
                If (Me._Categories Is Nothing) OrElse (Not Me._Categories.Equals(value)) Then
                    ' The old list is emptied before it is replaced, so any other code still
                    ' holding that list sees it become empty.
                    Me._Categories?.Clear()
                    Me._Categories = value
                    SortCategories()
                    NotifyEditedPropertyChanged("Categories")
                End If
            End Set
        End Property

        Private _ParentCategory As Integer
        Public Overloads Property ParentCategory As Integer
            Get
                Return _ParentCategory
            End Get
            Set(value As Integer)
                If Not _ParentCategory.Equals(value) Then
                    _ParentCategory = value
                    NotifyEditedPropertyChanged("ParentCategory")
                End If
            End Set
        End Property

        Private _DefaultCategoryKey As Enums.DefaultStoryCategoryKeyEnum = Enums.DefaultStoryCategoryKeyEnum.Local
        ''' <summary>
        ''' New categories default to the local stories key, the same key catStoryConversion uses.
        ''' </summary>
        Public Overloads Property DefaultCategoryKey As Enums.DefaultStoryCategoryKeyEnum
            Get
                Return _DefaultCategoryKey
            End Get
            Set(value As Enums.DefaultStoryCategoryKeyEnum)
                If Not _DefaultCategoryKey.Equals(value) Then
                    _DefaultCategoryKey = value
                    NotifyEditedPropertyChanged("DefaultCategoryKey")
                End If
            End Set
        End Property

        Private _BackColour As Integer = -1
        Public Overloads Property BackColour As Integer
            Get
                Return _BackColour
            End Get
            Set(value As Integer)
                If Not _BackColour.Equals(value) Then
                    _BackColour = value
                    NotifyEditedPropertyChanged("BackColour")
                End If
            End Set
        End Property

        Private _ForeColour As Integer
        Public Overloads Property ForeColour As Integer
            Get
                Return _ForeColour
            End Get
            Set(value As Integer)
                If Not _ForeColour.Equals(value) Then
                    _ForeColour = value
                    NotifyEditedPropertyChanged("ForeColour")
                End If
            End Set
        End Property

        Private _KillHours As Integer
        Public Overloads Property KillHours As Integer
            Get
                Return _KillHours
            End Get
            Set(value As Integer)
                If Not _KillHours.Equals(value) Then
                    _KillHours = value
                    NotifyEditedPropertyChanged("KillHours")
                End If
            End Set
        End Property

        Private _ArchiveHours As Integer
        Public Overloads Property ArchiveHours As Integer
            Get
                Return _ArchiveHours
            End Get
            Set(value As Integer)
                If Not _ArchiveHours.Equals(value) Then
                    _ArchiveHours = value
                    NotifyPropertyChanged("ArchiveHours")
                End If
            End Set
        End Property


        Private _UserLong As Integer
        Public Overloads Property UserLong As Integer
            Get
                Return _UserLong
            End Get
            Set(value As Integer)
                If Not _UserLong.Equals(value) Then
                    _UserLong = value
                    NotifyEditedPropertyChanged("UserLong")
                End If
            End Set
        End Property

        Private _WriteToScriptFile As Boolean
        ''' <summary>
        ''' If True, exporting/downloading/printing scripts should write to a file
        ''' </summary>
        Public Property WriteToScriptFile As Boolean
            Get
                Return _WriteToScriptFile
            End Get
            Set(value As Boolean)
                If Not _WriteToScriptFile.Equals(value) Then
                    _WriteToScriptFile = value
                    NotifyPropertyChanged("WriteToScriptFile")
                End If
            End Set
        End Property

        Private _IconReference As String
        ''' <summary>
        ''' An icon to be used for this category -if required
        ''' </summary>
        Public Overloads Property IconReference As String
            Get
                Return _IconReference
            End Get
            Set(value As String)
                If (_IconReference Is Nothing) OrElse (Not _IconReference.Equals(value)) Then
                    _IconReference = value
                    NotifyEditedPropertyChanged("IconReference")
                    ' HasIcon is computed from IconReference, so it is announced here for bindings
                    ' to refresh.
                    NotifyPropertyChanged("HasIcon")
                End If
            End Set
        End Property

        Private _IsEdited As Boolean
        ''' <summary>
        ''' Nothing in this class sets it back to False; the code that saves a category must clear
        ''' it.
        ''' </summary>
        Public Property IsEdited As Boolean
            Get
                Return _IsEdited
            End Get
            Set(value As Boolean)
                If Not _IsEdited.Equals(value) Then
                    _IsEdited = value
                    NotifyPropertyChanged("IsEdited")
                End If
            End Set
        End Property

        Public ReadOnly Property HasIcon As Boolean
            Get
                ' A reference of only spaces counts as no icon.
                Return Not String.IsNullOrWhiteSpace(Me.IconReference)
            End Get
        End Property

        Protected Sub SortCategories()
        End Sub

        ''' <summary>
        ''' The child gets this category's Reference as its parent and the child count before
        ''' insertion as its sort key. Example: with two children already present, the new one gets
        ''' SortKey 2. Adding to a plain List raises no PropertyChanged for Categories.
        ''' </summary>
        Public Sub AddCategory(cat As Category)
            cat.ParentReference = Me.Reference
            cat.SortKey = Me.Categories.Count
            Me.Categories.Add(cat)
        End Sub
    End Class


    ''' <summary>
    ''' Base category class
    ''' </summary>
    <Diagnostics.DebuggerDisplay("Ref:{Reference}, Name:'{Description}'")>
    Public MustInherit Class CategoryBase
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Base of the tree: every property below raises PropertyChanged only when its value
        ''' actually changes.
        ''' </summary>
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub

        Private _IsExpanded As Boolean
        Public Property IsExpanded As Boolean
            Get
                Return _IsExpanded
            End Get
            Set(value As Boolean)
                If Not _IsExpanded.Equals(value) Then
                    _IsExpanded = value
                    NotifyPropertyChanged("IsExpanded")
                End If
            End Set
        End Property

        Private _IndentLevel As Integer
        Public Property IndentLevel As Integer
            Get
                Return _IndentLevel
            End Get
            Set(value As Integer)
                If Not _IndentLevel.Equals(value) Then
                    _IndentLevel = value
                    NotifyPropertyChanged("IndentLevel")
                End If
            End Set
        End Property


        ''' <summary>
        ''' WithEvents moves the CollectionChanged handler onto whichever collection the field
        ''' holds, including the new one built by SortCategories.
        ''' </summary>
        Private WithEvents _Categories As New ObjectModel.ObservableCollection(Of CategoryBase)
        Public Property Categories As ObjectModel.ObservableCollection(Of CategoryBase)
            Get
                Return _Categories
            End Get
            Set(value As ObjectModel.ObservableCollection(Of CategoryBase))
                ' Any different collection is taken, sorted by description, and replaces the field
                ' before the notice is raised.
                If (Me._Categories Is Nothing) OrElse (Not Me._Categories.Equals(value)) Then
                    Me._Categories = value
                    SortCategories()
                    NotifyPropertyChanged("Categories")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Walks the base ObservableCollection in pre-order, the same as Category's version.
        ''' Children that return Nothing are skipped rather than added.
        ''' </summary>
        Public Function GetSelfAndDescendants() As List(Of CategoryBase)
            Dim temp As New List(Of CategoryBase)
            temp.Add(Me)
            For Each catItem As CategoryBase In Categories
                Dim childResults = catItem.GetSelfAndDescendants
                If childResults IsNot Nothing Then
                    temp.AddRange(childResults)
                End If
            Next
            Return temp
        End Function

        Private _Reference As Integer
        Public Property Reference As Integer
            Get
                Return _Reference
            End Get
            Set(value As Integer)
                If Not _Reference.Equals(value) Then
                    _Reference = value
                    NotifyPropertyChanged("Reference")
                End If
            End Set
        End Property

        Private _ParentReference As Integer
        Public Property ParentReference As Integer
            Get
                Return _ParentReference
            End Get
            Set(value As Integer)
                If Not _ParentReference.Equals(value) Then
                    _ParentReference = value
                    NotifyPropertyChanged("ParentReference")
                End If
            End Set
        End Property


        Private _SortKey As Integer
        Public Property SortKey As Integer
            Get
                Return _SortKey
            End Get
            Set(value As Integer)
                If Not _SortKey.Equals(value) Then
                    _SortKey = value
                    NotifyPropertyChanged("SortKey")
                End If
            End Set
        End Property

        Private _Description As String
        Public Property Description As String
            Get
                Return _Description
            End Get
            Set(value As String)
                If (_Description Is Nothing) OrElse (Not _Description.Equals(value)) Then
                    _Description = value
                    NotifyPropertyChanged("Description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' String.Compare is culture-aware and ranks Nothing before any text. Example: "Weather",
        ''' "Local" and Nothing sort to Nothing, "Local", "Weather". Building a new collection from
        ''' the sorted list raises no CollectionChanged, so sorting does not re-enter the handler.
        ''' </summary>
        Private Sub SortCategories()
            If Me.Categories IsNot Nothing Then
                Dim temp As List(Of CategoryBase) = Categories.ToList
                temp.Sort(Function(c1, c2) String.Compare(c1.Description, c2.Description))
                Me._Categories = New System.Collections.ObjectModel.ObservableCollection(Of CategoryBase)(temp)
            End If
        End Sub

        ''' <summary>
        ''' Every add, remove or replace re-sorts into a new collection instance. Code that kept the
        ''' previous Categories reference no longer has the live collection and should read the
        ''' property again after each change.
        ''' </summary>
        Private Sub _Categories_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _Categories.CollectionChanged
            SortCategories()
            NotifyPropertyChanged("Categories")
        End Sub


    End Class
End Namespace
