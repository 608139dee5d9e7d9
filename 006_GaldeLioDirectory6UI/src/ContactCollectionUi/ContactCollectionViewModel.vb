' View model for a contact browser that shows a category tree and a filtered contact list,
' exposing each piece of state as a property that raises PropertyChanged only when the value
' changes. InitialiseAsync loads the categories and runs an unfiltered contact search at the same
' time. After that, FilterContactsCommand sends search text through FilterContactsAsync, which
' builds query parameters from the selected category and the two flags and replaces
' FilteredContacts. Category lookups and removal walk the tree recursively. Database failures
' during reads are swallowed and turn into empty or False results, while category writes report
' errors through ReportError.
Imports System.ComponentModel
Imports GaldeLio.Common6.Wpf
Imports GaldeLio.Directory6.UI.CategoryUi

Namespace ContactCollectionUi

    Public Class ContactCollectionViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler _
            Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The property names passed in are string literals, so they must match the property names
        ''' exactly or bindings will not refresh.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Each level removes at most one direct child whose Reference matches, then leaves that
        ''' level at once so the collection is not enumerated after it changes. Otherwise it
        ''' recurses into the child, and the caller's loop then carries on with the remaining
        ''' siblings.
        ''' </summary>
        Friend Sub RemoveCategory(obj As Category, referenceToRemove As Integer)
            For Each cat As Category In obj.Categories
                If cat.Reference = referenceToRemove Then
                    obj.Categories.Remove(cat)
                    Exit Sub
                End If

                Try
                    RemoveCategory(cat, referenceToRemove)
                Catch ex As Exception
                    ' The message names the parent whose subtree failed. The loop goes on with the
                    ' next sibling instead of stopping.
                    ReportError(String.Format(Directory6.My.Resources.DirectoryStringResources.RemovingCategoryErrorText, obj.Description), ex, False)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' DirectoryDatabase stays Nothing here and must be assigned before any read. Until then,
        ''' reads fail inside their catch blocks and return an empty list or False.
        ''' </summary>
        Public Sub New()
            FilterContactsCommand = New Prism.Commands.DelegateCommand(Of String)(AddressOf FilterContacts)
        End Sub

        Public Sub New(directoryDb As DirectoryDatabase)
            FilterContactsCommand = New Prism.Commands.DelegateCommand(Of String)(AddressOf FilterContacts)
            Me.DirectoryDatabase = directoryDb
        End Sub

        Private _IsInitialised As Boolean

        Public Property IsInitialised As Boolean
            Get
                Return _IsInitialised
            End Get
            Set(value As Boolean)
                ' Value types are compared by Equals, so assigning the same Boolean raises no
                ' notification.
                If Not _IsInitialised.Equals(value) Then
                    _IsInitialised = value
                    NotifyPropertyChanged("IsInitialised")
                End If
            End Set
        End Property

        Private _LastSearches As List(Of String) = New List(Of String)

        Public Property LastSearches As List(Of String)
            Get
                Return _LastSearches
            End Get
            Set(value As List(Of String))
                ' When the field is Nothing, the setter always assigns and notifies, even if the
                ' new value is also Nothing. List(Of T) compares by reference, so a new list with
                ' the same contents still notifies.
                If _LastSearches Is Nothing OrElse Not _LastSearches.Equals(value) Then
                    _LastSearches = value
                    NotifyPropertyChanged("LastSearches")
                End If
            End Set
        End Property

        Private _ContactCategories As ObjectModel.ObservableCollection(Of Category)

        Public Property Categories As ObjectModel.ObservableCollection(Of Category)
            Get
                Return _ContactCategories
            End Get
            Set(value As ObjectModel.ObservableCollection(Of Category))
                If _ContactCategories Is Nothing OrElse Not _ContactCategories.Equals(value) Then
                    _ContactCategories = value
                    NotifyPropertyChanged("Categories")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Depth-first preorder search that returns the first node with the reference, checking the
        ''' node itself before its children. It returns Nothing for a null node or when nothing
        ''' matches.
        ''' </summary>
        Private Function FindCategory(reference As Integer, cat As Category) As Category
            If cat Is Nothing Then Return Nothing
            If cat.Reference = reference Then Return cat

            For Each subCategory In cat.Categories
                Dim c As Category = FindCategory(reference, subCategory)
                If c IsNot Nothing Then Return c
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Searches each root in order and returns an empty string when the reference is not found.
        ''' Categories must already be loaded, because enumerating Nothing throws.
        ''' </summary>
        Public Function GetCategoryName(reference As Integer) As String
            For Each cat In Categories
                Dim c = FindCategory(reference, cat)
                If c IsNot Nothing Then Return c.Description
            Next
            Return ""
        End Function

        Public Property FilterContactsCommand As Prism.Commands.DelegateCommand(Of String)

        ''' <summary>
        ''' The returned task is discarded, so the command returns before the search finishes.
        ''' Searches from the command are never silent.
        ''' </summary>
        Private Sub FilterContacts(searchText As String)
            FilterContactsAsync(searchText, False)
        End Sub


        Private _DirectoryDatabase As DirectoryDatabase

        Public Property DirectoryDatabase As DirectoryDatabase
            Get
                Return _DirectoryDatabase
            End Get
            Set(value As DirectoryDatabase)
                If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(value) Then
                    _DirectoryDatabase = value
                    NotifyPropertyChanged("DirectoryDatabase")
                End If
            End Set
        End Property

        Private _FilteredContacts As ObjectModel.ObservableCollection(Of FilteredContact)

        Public Property FilteredContacts As ObjectModel.ObservableCollection(Of FilteredContact)
            Get
                Return _FilteredContacts
            End Get
            Set(value As ObjectModel.ObservableCollection(Of FilteredContact))
                If _FilteredContacts Is Nothing OrElse Not _FilteredContacts.Equals(value) Then
                    _FilteredContacts = value
                    NotifyPropertyChanged("FilteredContacts")
                End If
            End Set
        End Property

        Private _SelectedCategory As Category

        Public Property SelectedCategory As Category
            Get
                Return _SelectedCategory
            End Get
            Set(value As Category)
                If _SelectedCategory Is Nothing OrElse Not _SelectedCategory.Equals(value) Then
                    _SelectedCategory = value
                    NotifyPropertyChanged("SelectedCategory")
                End If
            End Set
        End Property

        Private _SelectedContact As FilteredContact

        Public Property SelectedContact As FilteredContact
            Get
                Return _SelectedContact
            End Get
            Set(value As FilteredContact)
                If _SelectedContact Is Nothing OrElse Not _SelectedContact.Equals(value) Then
                    _SelectedContact = value
                    NotifyPropertyChanged("SelectedContact")
                End If
            End Set
        End Property

        Private _OnlyShowUsers As Boolean

        Public Property OnlyShowUsers As Boolean
            Get
                Return _OnlyShowUsers
            End Get
            Set(value As Boolean)
                If Not _OnlyShowUsers.Equals(value) Then
                    _OnlyShowUsers = value
                    NotifyPropertyChanged("OnlyShowUsers")
                End If
            End Set
        End Property

        Private _ShowDeletedItems As Boolean

        Public Property ShowDeletedItems As Boolean
            Get
                Return _ShowDeletedItems
            End Get
            Set(value As Boolean)
                If Not _ShowDeletedItems.Equals(value) Then
                    _ShowDeletedItems = value
                    NotifyPropertyChanged("ShowDeletedItems")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The category read starts before the await so that it runs alongside the contact search.
        ''' Only a successful category read sets IsInitialised. For example, if the category read
        ''' throws, it returns False, IsInitialised stays False, and the next call runs both loads
        ''' again.
        ''' </summary>
        Public Async Function InitialiseAsync(silentMode As Boolean) As Task
            If IsInitialised Then Return
            Dim categoriesTask As Task(Of Boolean) = ReadContactCategoriesAsync(silentMode)
            Await Task.WhenAll(FilterContactsAsync("", silentMode), categoriesTask)
            If categoriesTask.Result Then IsInitialised = True

        End Function


        ''' <summary>
        ''' Any failure, including a missing database, gives an empty list, which looks the same to
        ''' the caller as a search with no matches.
        ''' </summary>
        Public Async Function ReadContactsAsync(filterParams As FilterContactsParams, silentMode As Boolean) As Task(Of List(Of FilteredContact))
            Dim c As New List(Of FilteredContact)
            Try
                c = Await _DirectoryDatabase.ReadFilteredContactsAsync(filterParams, silentMode)
            Catch
                'don't return anything
            End Try

            Return c
        End Function

        Public Async Function ReadContactCategoriesAsync(silentMode As Boolean) As Task(Of Boolean)
            Try
                ' If the database returns Nothing, the ObservableCollection constructor throws.
                ' The exception is caught here and the method returns False.
                Categories = New ObjectModel.ObservableCollection(Of Category)(Await _DirectoryDatabase.ReadContactCategoriesAsync(silentMode))
                Return Categories IsNot Nothing
            Catch
                'don't return anything
            End Try

            Return False
        End Function


        Private Async Function FilterContactsAsync(searchText As String, silentMode As Boolean) As Task(Of Boolean)
            ' Distinct keeps the first occurrence, so a repeated search stays where it first
            ' appeared. For example, ["a","b"] plus "a" becomes ["a","b"]. The empty text sent by
            ' InitialiseAsync is recorded too. ToList creates a new list, so LastSearches always
            ' raises a notification.
            LastSearches.Add(searchText)
            LastSearches = LastSearches.Distinct.ToList

            Dim c As New FilterContactsParams With {
                .SelectedCategory = SelectedCategory,
                .OnlyShowUsers = OnlyShowUsers,
                .IncludeDeleted = ShowDeletedItems
            }
            ' Empty or whitespace-only text leaves SearchText at its default, so only the category
            ' and flag filters are applied.
            If Not String.IsNullOrWhiteSpace(searchText) Then c.SearchText = searchText

            ' The whole collection is replaced rather than changed in place, and SelectedContact
            ' is not cleared.
            FilteredContacts = New ObjectModel.ObservableCollection(Of FilteredContact)(Await ReadContactsAsync(c, silentMode))

            ' The result is always True, because read failures have already been absorbed by
            ' ReadContactsAsync.
            Return True
        End Function

        ''' <summary>
        ''' A null category is ignored. Renaming uses the same write call as adding, and its
        ''' returned category is discarded.
        ''' </summary>
        Friend Async Function RenameCategoryAsync(obj As Category) As Task
            If obj IsNot Nothing Then
                Try
                    Await DirectoryDatabase.WriteContactCategoryAsync(obj, False)
                Catch ex As Exception
                    ReportError(String.Format(Directory6.My.Resources.DirectoryStringResources.RenamingCategoryErrorText, obj.Description), ex, False)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Returns the category produced by the write, or Nothing after reporting the error, so
        ''' callers must check for Nothing.
        ''' </summary>
        Friend Async Function AddNewCategoryAsync(obj As Category) As Task(Of Category)
            Try
                Return Await DirectoryDatabase.WriteContactCategoryAsync(obj, False)
            Catch ex As Exception
                ReportError(String.Format(Directory6.My.Resources.DirectoryStringResources.AddingCategoryErrorText, obj.Description), ex, False)
                Return Nothing
            End Try
        End Function
    End Class

End Namespace
