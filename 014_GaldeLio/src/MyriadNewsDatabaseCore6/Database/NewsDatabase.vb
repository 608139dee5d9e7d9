' Manages the news database's category trees, small PNG category icons, new stories and connection
' properties. Bulletin and story category lists come from DatabaseSettings, which also supplies
' the reading speed given to new stories. New category references are worked out by walking the
' category tree: GetNewCategoryReference uses GetRootCategory and GetDescendantCategories, and
' both of those rely on the recursive FindCategory search. Connection properties raise
' PropertyChanged only when the assigned value differs from the stored one. Log events from the
' attached MyriadDatabase are passed on to AddEventToDirectoryAsync.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Directory6
Imports Category = GaldeLio.MyriadDatabaseCore6.News.Database.Category
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Drawing
Imports System.Timers
Imports GaldeLio.Common6.IO
Imports System.Threading

Namespace MyriadNewsDatabaseCore6.Database
   Partial Public Class NewsDatabase
      Implements INotifyPropertyChanged
      Implements INewsDatabase
      Implements IDatabaseConnection

      Private Const ROOT_CATEGORY_DESC As String = "##!##CATROOT##!##"

      Private MetricsWatcher As ObjectWatcher

      Private _ApplicationType As NewsApplicationTypeEnum
      Private _DatabaseName As String
      Private _DatabaseDescription As DatabaseDescription
      Private _DatabaseConnectionString As String
      Private _ServerConnectionString As String
      Private _CurrentUser As MyriadUser
      Private _MediaEngineSettings As MediaEngineSettings
      Private _FileLocations As GaldeLio.MyriadDatabaseCore6.SharedSettings.FileLocationsClass

      Private Const PRODUCT_NAME As String = "BR.MyriadNewsDatabaseCore5"
      Private Shared _lastDesignContext As LicenseContext

      Private Const NEWS6_DB_VERSIONNUMBER As Single = 6.00303

      Dim _IsHousekeeping As Boolean

      Private WithEvents _HouseKeepingTimer As System.Timers.Timer

      'to signify when the last housekeeping operation was performed
      Dim _LastHousekeepingUtc As DateTime?

      Dim _LastDatabaseAccessedTimerUtc As Date
      Const UPDATE_LASTACCESSED_INTERVALSECS As Integer = 120

      Private DEFAULT_BR_STORY As XElement

      ''' <summary>
      ''' Shared by every instance; the key is the lower-cased file name without extension and the
      ''' value is PNG-encoded image bytes.
      ''' </summary>
      Private Shared _CategoryIcons As New Dictionary(Of String, Byte())

      Private Shared _licenseChecked As Boolean = False

      Public Function GetBulletinCategories() As ObjectResult(Of List(Of Category)) Implements INewsDatabase.GetBulletinCategories
         ' Wraps the BulletinCategories list held by DatabaseSettings in an ObjectResult.
         Return New ObjectResult(Of List(Of Category))(DatabaseSettings.BulletinCategories)
      End Function

      Public Function GetStoryCategories() As ObjectResult(Of List(Of Category)) Implements INewsDatabase.GetStoryCategories
         Return New ObjectResult(Of List(Of Category))(DatabaseSettings.StoryCategories)
      End Function

      ''' <summary>
      ''' Reloads only when forced or when the cache is Nothing or empty. Icons are gathered into a
      ''' temporary dictionary and swapped in at the end, so readers never see a half-filled cache.
      ''' If listing the directory fails, the cache is set to Nothing, so the next call reloads it.
      ''' </summary>
      Friend Shared Sub CacheCategoryIcons(imagesDir As String, forceReload As Boolean)
         If forceReload OrElse _CategoryIcons Is Nothing OrElse _CategoryIcons.Count <= 0 Then
            Dim tempIcons As New Dictionary(Of String, Byte())
            Try
               Dim pngImageFiles As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(imagesDir, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.png")
               For Each pngImage As String In pngImageFiles
                  Dim iconKey As String = Path.GetFileNameWithoutExtension(pngImage).ToLower
                  ' A file that cannot be loaded is skipped on its own. So is a file whose key is
                  ' already present, because Dictionary.Add throws on a duplicate key and the
                  ' inner Catch absorbs it.
                  Try
                     Using img As Image = Image.FromFile(pngImage)
                        ' Only images at most 32 pixels wide and 32 pixels high are cached; larger
                        ' ones are silently left out.
                        If img.Width <= 32 AndAlso img.Height <= 32 Then
                           Using imgStream As New MemoryStream
                              ' The image is re-encoded as PNG, so the stored bytes are a fresh
                              ' encoding rather than the file's original contents.
                              img.Save(imgStream, Imaging.ImageFormat.Png)
                              imgStream.Seek(0, SeekOrigin.Begin)
                              ' VB array bounds are inclusive, so an upper bound of Length - 1
                              ' gives exactly Length bytes.
                              Dim imgData(CInt(imgStream.Length - 1)) As Byte
                              imgStream.Read(imgData, 0, imgData.Length)
                              tempIcons.Add(iconKey, imgData)
                           End Using
                        End If
                     End Using
                  Catch ex As Exception

                  End Try
               Next
               _CategoryIcons = tempIcons
            Catch ex As Exception
               ___BRDebug.AppendException2(ex)
               _CategoryIcons = Nothing
            End Try
         End If

      End Sub

      ''' <summary>
      ''' Flattens each root story category together with all its descendants and returns the first
      ''' one with the matching reference, or Nothing. Bulletin categories are not searched.
      ''' </summary>
      Public Function GetCategoryByReference(reference As Integer) As Category Implements INewsDatabase.GetCategoryByReference
         Dim catList As New List(Of Category)
         For Each rootCat In Me.DatabaseSettings.StoryCategories
            catList.AddRange(rootCat.GetSelfAndDescendants)
         Next
         Return catList.Where(Function(c) c.Reference = reference).FirstOrDefault
      End Function

      ''' <summary>
      ''' Depth-first search that does not descend below a match. categoryOut is left unchanged when
      ''' nothing matches, so callers must clear it first. If several nodes share a reference, the
      ''' last one visited wins.
      ''' </summary>
      Public Sub FindCategory(reference As Integer, category As Category, ByRef categoryOut As Category) Implements INewsDatabase.FindCategory
         If category.Reference = reference Then
            categoryOut = category
         Else
            For Each c In category.Categories
               FindCategory(reference, c, categoryOut)
            Next
         End If
      End Sub

      ''' <summary>
      ''' Pre-order walk that appends the reference of the category and of every descendant to an
      ''' existing list.
      ''' </summary>
      Private Sub GetDescendantCategories(category As Category, ByRef outCategories As List(Of Integer))
         outCategories.Add(category.Reference)
         For Each c In category.Categories
            GetDescendantCategories(c, outCategories)
         Next
      End Sub

      ''' <summary>
      ''' Gets a new unique category reference number based on the category being placed either at the root level or under an existing category
      ''' </summary>
      Public Function GetNewCategoryReference(catType As CategoryTypeEnum, newCategory As Category, rootCategories As List(Of Category)) As Integer
         ' Root level (ParentReference 0): take the highest root reference and add 100, repeating
         ' while the result is reserved. For example, roots 100 and 200 give 300, or 400 if 300 is
         ' a default story key. With no roots the result is 100. Child level: take the highest
         ' reference anywhere in the new category's root subtree and add 1. For example, root 200
         ' with children 201 and 202 gives 203. The child value is not checked against reserved
         ' keys, and it is 0 when no root is found.
         Dim newRef As Integer
         Dim allReferences As New List(Of Integer)
         If catType = CategoryTypeEnum.Story Then
            ' Story categories must not reuse the values of DefaultStoryCategoryKeyEnum.
            allReferences.AddRange(CType([Enum].GetValues(GetType(DefaultStoryCategoryKeyEnum)), IEnumerable(Of Integer)))
         End If
         ' 0 is reserved because a ParentReference of 0 marks a root-level category.
         If Not allReferences.Contains(0) Then
            allReferences.Add(0)
         End If


         If newCategory.ParentReference = 0 Then
            newRef = (From c In rootCategories Order By c.Reference Descending Select c.Reference).Take(1).FirstOrDefault
            Do
               newRef += 100
            Loop While allReferences.Contains(newRef)
         Else
            Dim rootCat As Category = GetRootCategory(newCategory, rootCategories)
            If rootCat IsNot Nothing Then
               Dim catRefList As New List(Of Integer)
               GetDescendantCategories(rootCat, catRefList)
               newRef = (From catRef In catRefList Order By catRef Descending Select catRef).Take(1).FirstOrDefault
               newRef += 1
            End If
         End If
         Return newRef
      End Function

      ''' <summary>
      ''' Climbs from the category's parent reference one ancestor at a time, using FindCategory
      ''' within each top-level category, and stops at the first ancestor whose ParentReference is
      ''' 0. Example: parent 203, whose parent is 200, whose parent is 0, returns category 200.
      ''' Nothing is returned when the parent is never found.
      ''' </summary>
      Private Function GetRootCategory(category As Category, fromCategories As List(Of Category)) As Category
         Dim result As Category = Nothing
         Dim soughtReference As Integer = category.ParentReference
         Dim parentFound As Category = Nothing
         For Each c In fromCategories
            Do
               FindCategory(soughtReference, c, parentFound)
               If parentFound IsNot Nothing Then
                  If parentFound.ParentReference = 0 Then
                     result = parentFound
                     Exit For
                  Else
                     soughtReference = parentFound.ParentReference
                  End If
               End If
            Loop Until parentFound Is Nothing
         Next
         Return result
      End Function

      ''' <summary>
      ''' Adds one for cat and one for each descendant onto the incoming count and returns the
      ''' running total. Pass 0 to count a single subtree; a root with two leaf children gives 3.
      ''' </summary>
      Public Function GetCategoryDescendantCount(cat As Category, ByRef count As Integer) As Integer
         count += 1
         For Each c In cat.Categories
            GetCategoryDescendantCount(c, count)
         Next
         Return count
      End Function

      Public Function GetNewStory() As ObjectResult(Of Story) Implements INewsDatabase.GetNewStory
         ' Builds a story with a fresh GUID. Author stays Nothing without a current user.
         ' WordsPerMinute and AttachmentBase keep their defaults when the settings or file
         ' locations are missing. AttachmentBase is the "StoryFiles" folder under the News file
         ' location.
         Dim s As New Story
         With s
            .Category = Category.catStoryConversion
            .Author = Me.CurrentUser?.Name
            If Me.DatabaseSettings IsNot Nothing Then _
               .WordsPerMinute = Me.DatabaseSettings.ReadWordsPerMinute
            .GUID = Guid.NewGuid
            If Me.MyriadDatabase?.FileLocations IsNot Nothing Then _
               .AttachmentBase = IO.Path.Combine(Me.MyriadDatabase.FileLocations.News, "StoryFiles")
         End With
         Return New ObjectResult(Of Story)(s)
      End Function

#Region "Events"
      Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
      ''' <summary>
      ''' Used by the property setters below; subscribers receive this instance as sender.
      ''' </summary>
      Protected Friend Sub NotifyPropertyChanged(propName As String)
         RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
      End Sub

      Public Event BulletinSaved As BulletinSavedEventHandler
      Public Event ItemDeleted As ItemDeletedEventHandler
      Public Event StoryWritten As StoryWrittenEventHandler
      Public Event HouseKeepingStarted As HouseKeepingStartedEventHandler
      Public Event HouseKeepingCategory As HouseKeepingCategoryEventHandler
      Public Event HouseKeepingFinished As HouseKeepingFinishedEventHandler
#End Region

#Region "Properties"


      Public Property SharedSettings As SharedSettings Implements IDatabaseConnection.SharedSettings
         Get
            Return Me._SharedSettings
         End Get
         Set
            ' When the stored value is Nothing the assignment always notifies, even if the new
            ' value is also Nothing. Otherwise the type's own Equals decides whether anything
            ' changed.
            If Me._SharedSettings Is Nothing OrElse Not Me._SharedSettings.Equals(Value) Then
               Me._SharedSettings = Value
               Me.NotifyPropertyChanged("SharedSettings")
            End If
         End Set
      End Property
      Dim _SharedSettings As SharedSettings

      Public Property MyriadDatabaseName As String Implements IDatabaseConnection.MyriadDatabaseName
         Get
            Return Me._MyriadDatabaseName
         End Get
         Set
            If Me._MyriadDatabaseName Is Nothing OrElse Not Me._MyriadDatabaseName.Equals(Value) Then
               Me._MyriadDatabaseName = Value
               Me.NotifyPropertyChanged("MyriadDatabaseName")
            End If
         End Set
      End Property
      Dim _MyriadDatabaseName As String

      Public Property DirectoryDatabase As DirectoryDatabase Implements IDatabaseConnection.DirectoryDatabase
         Get
            Return Me._DirectoryDatabase
         End Get
         Set
            If Me._DirectoryDatabase Is Nothing OrElse Not Me._DirectoryDatabase.Equals(Value) Then
               Me._DirectoryDatabase = Value
               Me.NotifyPropertyChanged("DirectoryDatabase")
            End If
         End Set
      End Property
      Dim _DirectoryDatabase As DirectoryDatabase
      Private WithEvents _MyriadDatabase As MyriadDatabase

      ''' <summary>
      ''' Because the field is declared WithEvents, this handler follows whichever MyriadDatabase is
      ''' assigned through the property; Nothing log items are ignored.
      ''' </summary>
      Private Sub _MyriadDatabase_LogActionEvent(sender As MyriadDatabase, logItem As EventItem) Handles _MyriadDatabase.LogActionEvent
         If logItem IsNot Nothing Then
            Me.AddEventToDirectoryAsync(logItem)
         End If
      End Sub
      Public Property MyriadDatabase As MyriadDatabase Implements IDatabaseConnection.MyriadDatabase
         Get
            Return Me._MyriadDatabase
         End Get
         Set
            If Me._MyriadDatabase Is Nothing OrElse Not Me._MyriadDatabase.Equals(Value) Then
               Me._MyriadDatabase = Value
               Me.NotifyPropertyChanged("MyriadDatabase")
            End If
         End Set
      End Property

      Public Property CurrentLogin As String Implements IDatabaseConnection.CurrentLogin
         Get
            Return Me._CurrentLogin
         End Get
         Private Set
            ' The private setter raises no PropertyChanged, unlike the public settable properties.
            Me._CurrentLogin = Value
         End Set
      End Property
      Dim _CurrentLogin As String

      Public Property ComputerName As String Implements IDatabaseConnection.ComputerName
         Get
            Return Me._ComputerName
         End Get
         Private Set
            Me._ComputerName = Value
         End Set
      End Property
      Dim _ComputerName As String

      Public Property DatabaseSettings As NewsDatabaseSettings Implements INewsDatabase.DatabaseSettings
         Get
            Return Me._DatabaseSettings
         End Get
         Set(ByVal Value As NewsDatabaseSettings)
            ' DatabaseSettings must be set before GetStoryCategories, GetCategoryByReference or
            ' GetBulletinCategories is used, since they read it without a Nothing check.
            If Me._DatabaseSettings Is Nothing OrElse Not Me._DatabaseSettings.Equals(Value) Then
               Me._DatabaseSettings = Value
               Me.NotifyPropertyChanged("DatabaseSettings")
            End If
         End Set
      End Property
      Dim _DatabaseSettings As NewsDatabaseSettings
#End Region


   End Class
End Namespace
