' Fetches pages of posts from the site's WordPress REST API on a background worker and turns each
' JSON post into an Article, tallying category counts on the main window as it goes. RequestPage
' sets pageNumber and downloadAll and then starts the worker. Download runs off the UI thread and
' either leaves the raw body in e.Result or sets responseStatus to "error". ParseTitles runs when
' the worker completes, parses the page and, in load-all mode, restarts the worker for the next
' page until a request fails. pageNumber, downloadAll and responseStatus are module state shared
' by these three steps.
Imports Newtonsoft.Json.Linq
Imports System.ComponentModel
Imports System.Web
Imports System.Net
Imports System.IO
Imports System.Net.Cache
Imports System.Text
Imports System.Windows

Module Downloader

    ''' <summary>
    ''' Last requested page; starting at 0 makes the first ordinary request ask for page 1.
    ''' </summary>
    Private pageNumber As UInteger = 0
    ''' <summary>
    ''' The page number is appended between this prefix and excludedCategoryQuery, and per_page=8
    ''' caps each page at eight posts.
    ''' </summary>
    Private ReadOnly postsPageUrl As String = ConfigurationManager.AppSettings("SiteAddress") & "/wp-json/wp/v2/posts/?per_page=8&page="
    Private ReadOnly excludedCategoryQuery As String = "&categories_exclude=4715"
    ''' <summary>
    ''' While True, ParseTitles chains straight into the next page after each page is parsed.
    ''' </summary>
    Private downloadAll As Boolean
    ''' <summary>
    ''' Cleared by RequestPage and set to "error" by Download on a WebException; ParseTitles then
    ''' skips parsing and stops any load-all chain.
    ''' </summary>
    Private responseStatus As String = String.Empty

    Public Function BgWorkerDownloaderIsBusy() As Boolean
        If bgWorkerDownloader Is Nothing Then Return False
        Return bgWorkerDownloader.IsBusy
    End Function

    Private WithEvents bgWorkerDownloader As BackgroundWorker = New BackgroundWorker

    ''' <summary>
    ''' Calls made while a download runs are ignored, so requests never overlap. With all=True the
    ''' list is cleared and loading restarts at page 1; otherwise the page advances by one, e.g.
    ''' from 3 to 4.
    ''' </summary>
    Public Sub RequestPage(Optional ByVal all As Boolean = False)
        If BgWorkerDownloaderIsBusy() Then Exit Sub
        downloadAll = all
        responseStatus = String.Empty
        If all Then
            pageNumber = 1
            MainWindowObject.TitlesCollectionProp.Clear()
        End If
        If Not all Then pageNumber += 1

        ' Download runs on a pool thread, and ParseTitles runs when it completes.
        bgWorkerDownloader.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Every exception is caught here, so e.Error stays Nothing. Failures reach ParseTitles only
    ''' through responseStatus or through an empty e.Result.
    ''' </summary>
    Private Sub Download(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkerDownloader.DoWork
        Dim myHttpWebResponse As HttpWebResponse = Nothing
        Dim myStreamReader As StreamReader = Nothing
        Dim myHttpWebRequest As HttpWebRequest = Nothing

        ' For page 2 the URL ends in "posts/?per_page=8&page=2&categories_exclude=4715".
        Dim url As String = postsPageUrl & pageNumber & excludedCategoryQuery
        Try
            ' Create a new 'HttpWebRequest' object for the specified URL.
            myHttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
            myHttpWebRequest.Timeout = 120000 '= 120 sec
            myHttpWebRequest.MaximumAutomaticRedirections = 4
            myHttpWebRequest.Accept = "application/json"
            ' NoCacheNoStore makes every page request go to the server instead of a local cache.
            myHttpWebRequest.CachePolicy = New HttpRequestCachePolicy(HttpRequestCacheLevel.NoCacheNoStore)
            myHttpWebRequest.Method = "GET"

            ' Assign the response object of HttpWebRequest to a HttpWebResponse variable.
            myHttpWebResponse = DirectCast(myHttpWebRequest.GetResponse(), HttpWebResponse)
            myStreamReader = New StreamReader(myHttpWebResponse.GetResponseStream(), Encoding.UTF8)

            e.Result = myStreamReader.ReadToEnd()

        Catch ex As Exception

            If TypeOf ex Is WebException Then
                ' Some failures, such as a timeout, carry no response, so there is no body to
                ' read.
                If DirectCast(ex, WebException).Response IsNot Nothing Then
                    Dim r As New StreamReader(DirectCast(ex, WebException).Response.GetResponseStream(), Encoding.UTF8)
                    ' A request past the last page returns an error body containing
                    ' rest_post_invalid_page_number, and this extra dialog shows for it alone.
                    If r.ReadToEnd.Contains("rest_post_invalid_page_number") Then MessageBox.Show(ex.Message, "Завантажено вже всі сторінки", MessageBoxButton.OK, MessageBoxImage.Error)
                    r.Dispose()
                End If

                ' This shows for every WebException, so a request past the last page raises two
                ' dialogs. Setting "error" is what ends a load-all run.
                MessageBox.Show(ex.Message, "WebException. Сталася помилка під час завантаження", MessageBoxButton.OK, MessageBoxImage.Error)
                responseStatus = "error"

            Else
                ' Other failures leave responseStatus empty and e.Result Nothing, so ParseTitles
                ' stops at its empty-string check.
                MessageBox.Show(ex.Message, "Сталася помилка під час завантаження", MessageBoxButton.OK, MessageBoxImage.Error)
            End If

        Finally
            ' The Finally block closes the reader and the response whether the request succeeded
            ' or failed.
            If myStreamReader IsNot Nothing Then myStreamReader.Close()
            If myHttpWebResponse IsNot Nothing Then myHttpWebResponse.Close()
        End Try
    End Sub

    Public Sub ParseTitles(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorkerDownloader.RunWorkerCompleted

        If e.Error IsNot Nothing Then Exit Sub
        If responseStatus = "error" Then Exit Sub

        Dim str As String = CStr(e.Result)
        If String.IsNullOrEmpty(str) Then Exit Sub

        Try
            Dim result As JArray = JArray.Parse(str)
            For Each line As JToken In result
                Dim cats As New List(Of String)()
                ' Each numeric category id is tallied below and also kept as a string for the
                ' Article.
                Dim categoriesArray = line("categories").ToArray
                Dim cat As UInteger = 0
                For i As Integer = 0 To categoriesArray.Length - 1
                    cat = categoriesArray(i).ToObject(Of UInteger)
                    cats.Add(CStr(cat))
                    ' A matching id increments that counter on the main window and raises its
                    ' change notice. Other ids only go into cats, and a post in two listed
                    ' categories bumps two counters.
                    Select Case cat
                        Case 11679
                            MainWindowObject.WatchuaAmount += 1
                            MainWindowObject.NotifyPropertyChanged("WatchuaAmount")
                        Case 1 '"Новини"
                            MainWindowObject.NewsAmount += 1
                            MainWindowObject.NotifyPropertyChanged("NewsAmount")
                        Case 8 '"Рецензії"
                            MainWindowObject.ReviewsAmount += 1
                            MainWindowObject.NotifyPropertyChanged("ReviewsAmount")
                        Case 163 '"Статті"
                            MainWindowObject.ArticlesAmount += 1
                            MainWindowObject.NotifyPropertyChanged("ArticlesAmount")
                        Case 179 '"Відео"
                            MainWindowObject.VideosAmount += 1
                            MainWindowObject.NotifyPropertyChanged("VideosAmount")
                        Case 11065 '"Подкасти"
                            MainWindowObject.PodcastsAmount += 1
                            MainWindowObject.NotifyPropertyChanged("PodcastsAmount")

                    End Select
                Next

                ' The title, description and time are HTML-decoded; the link and id are passed as
                ' they are. A missing key throws, and the Catch shows the message and skips the
                ' rest of this page.
                Article.Create(
                    HttpUtility.HtmlDecode(line("title")("rendered").ToString),
                    HttpUtility.HtmlDecode(line("short_description").ToString),
                    HttpUtility.HtmlDecode(line("time_publication").ToString),
                    line("link").ToString,
                    line("id").ToObject(Of UInteger),
                    cats)

            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Load-all continues after a parse error as well. Only a WebException, which sets "error",
        ' ends the chain.
        If (downloadAll And Not responseStatus = "error") Then
            pageNumber += 1
            bgWorkerDownloader.RunWorkerAsync()
        End If

        ' Published after every page, including during load-all, so the UI shows the latest page
        ' fetched.
        MainWindowObject.PageNumber = pageNumber
        MainWindowObject.NotifyPropertyChanged("PageNumber")
    End Sub

End Module
