''' <summary>
''' One post of the feed, as ParseTitles hands it on.
''' </summary>
Public Class Article

    Public Property Title As String
    Public Property ShortDescription As String
    Public Property TimePublication As String
    Public Property Link As String
    Public Property Id As UInteger
    ''' <summary>
    ''' Every category id of the post, as strings, the form that FilterByCategory's parameter takes.
    ''' </summary>
    Public Property Categories As List(Of String)

    ''' <summary>
    ''' Makes an article and adds it to the list that the main window shows.
    ''' </summary>
    Public Shared Sub Create(title As String, shortDescription As String, timePublication As String, link As String, id As UInteger, categories As List(Of String))
        MainWindowObject.TitlesCollectionProp.Add(New Article With {
            .Title = title,
            .ShortDescription = shortDescription,
            .TimePublication = timePublication,
            .Link = link,
            .Id = id,
            .Categories = categories
        })
    End Sub

End Class
