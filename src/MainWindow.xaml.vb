''' <summary>
''' Shows the loaded titles and the amounts that Downloader counts, and handles every command of
''' MyCommands.
''' </summary>
Class MainWindow
    Implements INotifyPropertyChanged

    Public ReadOnly Property TitlesCollectionProp As New ObservableCollection(Of Article)
    Public Property WatchuaAmount As UInteger
    Public Property NewsAmount As UInteger
    Public Property ReviewsAmount As UInteger
    Public Property ArticlesAmount As UInteger
    Public Property VideosAmount As UInteger
    Public Property PodcastsAmount As UInteger
    Public Property PageNumber As UInteger

    ''' <summary>
    ''' The category id that FilterByCategory last sent; Nothing shows the titles of every category.
    ''' </summary>
    Private categoryFilter As String

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' An empty name tells the bindings that every property changed.
    ''' </summary>
    Public Sub NotifyPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    Private Sub Loading_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Not BgWorkerDownloaderIsBusy()
    End Sub

    Private Sub LoadMoreTitles_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        RequestPage()
    End Sub

    ''' <summary>
    ''' RequestPage(True) clears the list, so the amounts restart with it and count the titles in it.
    ''' </summary>
    Private Sub LoadAll_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        WatchuaAmount = 0
        NewsAmount = 0
        ReviewsAmount = 0
        ArticlesAmount = 0
        VideosAmount = 0
        PodcastsAmount = 0
        NotifyPropertyChanged(String.Empty)
        RequestPage(True)
    End Sub

    Private Sub TitleSelected_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = TitlesList.SelectedItem IsNot Nothing
    End Sub

    Private Sub CopyURL_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Clipboard.SetText(CType(TitlesList.SelectedItem, Article).Link)
    End Sub

    ''' <summary>
    ''' The shell opens the link in the default browser.
    ''' </summary>
    Private Sub ViewInBrowser_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Process.Start(CType(TitlesList.SelectedItem, Article).Link)
    End Sub

    Private Sub FocusFindField_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        FindField.Visibility = Visibility.Visible
        FindField.Focus()
    End Sub

    ''' <summary>
    ''' Emptying the field raises TextChanged, which shows all titles again.
    ''' </summary>
    Private Sub HideFindField_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        FindField.Clear()
        FindField.Visibility = Visibility.Collapsed
    End Sub

    Private Sub FilterByCategory_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        categoryFilter = TryCast(e.Parameter, String)
        FilterTitles()
    End Sub

    Private Sub FindField_TextChanged(sender As Object, e As TextChangedEventArgs)
        FilterTitles()
    End Sub

    ''' <summary>
    ''' Setting the filter of the list's view applies it at once.
    ''' </summary>
    Private Sub FilterTitles()
        CollectionViewSource.GetDefaultView(TitlesCollectionProp).Filter = AddressOf TitlePasses
    End Sub

    ''' <summary>
    ''' A title shows when it is in the chosen category and contains the find field's text, in any
    ''' case; an empty field hides none.
    ''' </summary>
    Private Function TitlePasses(item As Object) As Boolean
        Dim post = CType(item, Article)
        Return (categoryFilter Is Nothing OrElse post.Categories.Contains(categoryFilter)) AndAlso
            post.Title.IndexOf(FindField.Text, StringComparison.CurrentCultureIgnoreCase) >= 0
    End Function

End Class
