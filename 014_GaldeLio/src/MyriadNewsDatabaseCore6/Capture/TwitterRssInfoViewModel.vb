' Wraps a TwitterRssInfo item for data binding and resolves its stored category reference and
' priority id into objects looked up in a NewsDatabase. The constructor stores the database, then
' the model, then runs both lookups. When the wrapped item raises PropertyChanged, the matching
' lookup is re-run and the event is passed on to this view model's listeners. A separate comparer
' treats items as duplicates when their SourceUri values match ignoring case.
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadNewsDatabaseCore6.Database

Namespace MyriadNewsDatabaseCore6.Capture


    ''' <summary>
    ''' Two items are equal when their SourceUri strings match under invariant culture with case
    ''' ignored, so hashed sets or Distinct collapse entries from the same source.
    ''' </summary>
    Public Class TwitterRssInfoSourceComparer
        Implements IEqualityComparer(Of TwitterRssInfo)

        Public Overloads Function Equals(ByVal x As TwitterRssInfo, ByVal y As TwitterRssInfo) As Boolean Implements IEqualityComparer(Of TwitterRssInfo).Equals
            ' Two null items count as equal, and exactly one null makes them unequal, so the
            ' SourceUri comparison only sees two non-null items.
            If x Is Nothing AndAlso y Is Nothing Then Return True
            If x Is Nothing Or y Is Nothing Then Return False
            Return String.Equals(x?.SourceUri, y?.SourceUri, StringComparison.InvariantCultureIgnoreCase)
        End Function

        Public Overloads Function GetHashCode(obj As TwitterRssInfo) As Integer Implements IEqualityComparer(Of TwitterRssInfo).GetHashCode
            ' Lower-casing before hashing gives URIs that differ only in case the same hash, as
            ' Equals requires; a null item or null SourceUri hashes to 0.
            If obj?.SourceUri IsNot Nothing Then Return obj.SourceUri.ToLower.GetHashCode
            Return 0
        End Function


    End Class

    <DebuggerDisplay("{Model.Reference} : {Model.SourceUri}")>
    Public Class TwitterRssInfoViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' NewsDatabase is assigned before the two lookups because UpdateCategory and
        ''' UpdatePriority both query it.
        ''' </summary>
        Sub New(item As TwitterRssInfo, newsDatabase As NewsDatabase)

            Me.NewsDatabase = newsDatabase
            Model = item

            UpdateCategory()
            UpdatePriority()

        End Sub

#Region " Model Load - Load Suggested Values For Source "

        Private Sub UpdateCategory()
            Category = NewsDatabase.GetCategoryByReference(_Model.Category)
        End Sub

        Private Sub UpdatePriority()
            Priority = NewsDatabase.GetPriorityFromId(_Model.Priority)
        End Sub

#End Region


        ''' <summary>
        ''' Runs through WithEvents whenever the wrapped item changes. A Category or Priority change
        ''' re-runs that lookup, and then the item's own event is raised again with the item as
        ''' sender.
        ''' </summary>
        Private Sub _Model_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _Model.PropertyChanged
            Select Case e.PropertyName
                Case "Category"
                    UpdateCategory()
                Case "Priority"
                    UpdatePriority()

            End Select

            RaiseEvent PropertyChanged(sender, e)
        End Sub

        Private WithEvents _Model As TwitterRssInfo

        Public Property Model As TwitterRssInfo
            Get
                Return _Model
            End Get
            Set(value As TwitterRssInfo)
                ' When no model is stored yet, the new value is always taken and the change is
                ' raised, even if the new value is Nothing.
                If _Model Is Nothing OrElse Not _Model.Equals(value) Then
                    _Model = value

                    ' A Nothing property name tells binding listeners that every property may have
                    ' changed. Assigning _Model also moves the WithEvents handler to the new
                    ' instance.
                    NotifyPropertyChanged(Nothing)
                End If
            End Set
        End Property

        Private _NewsDatabase As NewsDatabase

        Public Property NewsDatabase As NewsDatabase
            Get
                Return _NewsDatabase
            End Get
            Set(value As NewsDatabase)
                If _NewsDatabase Is Nothing OrElse Not _NewsDatabase.Equals(value) Then
                    _NewsDatabase = value

                    NotifyPropertyChanged("NewsDatabase")
                End If
            End Set
        End Property

        Private _categoryName As Category

        Public Property Category As Category
            Get
                Return _categoryName
            End Get
            Set(value As Category)
                If _categoryName Is Nothing OrElse Not _categoryName.Equals(value) Then
                    _categoryName = value

                    NotifyPropertyChanged("Category")
                End If
            End Set
        End Property

        Private _priority As Category

        ''' <summary>
        ''' Holds the object GetPriorityFromId returns for the model's Priority id, and raises a
        ''' change only when the new value differs.
        ''' </summary>
        Public Property Priority As Category
            Get
                Return _priority
            End Get
            Set(value As Category)
                If _priority Is Nothing OrElse Not _priority.Equals(value) Then
                    _priority = value

                    NotifyPropertyChanged("Priority")
                End If
            End Set
        End Property
    End Class

End Namespace
