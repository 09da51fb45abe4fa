' Defines the window's routed commands as lazily created single instances. Each property builds
' its command on the first read and returns that same object afterwards, so XAML bindings and code
' handlers refer to one command. Three are RoutedUICommand with Ukrainian display text; the rest
' are plain RoutedCommand with only a name. MyCommands is the owner type of every command.
Imports System.Windows.Input

Public Module MyCommands

    ''' <summary>
    ''' Each backing field stays Nothing until its property is first read.
    ''' </summary>
    Private copyURLCommand As RoutedUICommand = Nothing
    Private viewInBrowserCommand As RoutedUICommand = Nothing

    Private loadMoreTitlesCommand As RoutedUICommand = Nothing
    Private loadAllCommand As RoutedCommand = Nothing
    Private focusFindFieldCommand As RoutedCommand = Nothing
    Private hideFindFieldCommand As RoutedCommand = Nothing
    Private filterByCategoryCommand As RoutedCommand = Nothing

    ''' <summary>
    ''' The Nothing check creates the command once; every later read returns the stored instance.
    ''' </summary>
    Public ReadOnly Property FilterByCategory As RoutedCommand
        Get
            If filterByCategoryCommand Is Nothing Then
                filterByCategoryCommand = New RoutedCommand("FilterByCategory", GetType(MyCommands))
            End If
            Return filterByCategoryCommand
        End Get
    End Property
    Public ReadOnly Property HideFindField As RoutedCommand
        Get
            If hideFindFieldCommand Is Nothing Then
                hideFindFieldCommand = New RoutedCommand("HideFindField", GetType(MyCommands))
            End If
            Return hideFindFieldCommand
        End Get
    End Property

    ''' <summary>
    ''' For RoutedUICommand the first argument is the text that menus and buttons can show, and the
    ''' second is the command's name.
    ''' </summary>
    Public ReadOnly Property LoadMoreTitles As RoutedUICommand
        Get
            If loadMoreTitlesCommand Is Nothing Then
                loadMoreTitlesCommand = New RoutedUICommand("Завантажити заголовки", "LoadMoreTitles", GetType(MyCommands))
            End If
            Return loadMoreTitlesCommand
        End Get
    End Property

    Public ReadOnly Property CopyURL As RoutedUICommand
        Get
            If copyURLCommand Is Nothing Then
                copyURLCommand = New RoutedUICommand("Копіювати посиланя", "CopyURL", GetType(MyCommands))
            End If
            Return copyURLCommand
        End Get
    End Property

    Public ReadOnly Property ViewInBrowser As RoutedUICommand
        Get
            If viewInBrowserCommand Is Nothing Then
                viewInBrowserCommand = New RoutedUICommand("Відкрити в HTML–переглядачі", "ViewInBrowser", GetType(MyCommands))
            End If
            Return viewInBrowserCommand
        End Get
    End Property

    ''' <summary>
    ''' This command uses the same pattern but as a RoutedCommand, so it carries a name and no
    ''' display text.
    ''' </summary>
    Public ReadOnly Property LoadAll As RoutedCommand
        Get
            If loadAllCommand Is Nothing Then
                loadAllCommand = New RoutedCommand("LoadAll", GetType(MyCommands))
            End If
            Return loadAllCommand
        End Get
    End Property

    Public ReadOnly Property FocusFindField As RoutedCommand
        Get
            If focusFindFieldCommand Is Nothing Then
                focusFindFieldCommand = New RoutedCommand("FocusFindField", GetType(MyCommands))
            End If
            Return focusFindFieldCommand
        End Get
    End Property

End Module
