Imports System.Windows.Input

''' <summary>
''' Each command is created on first read and then reused. Command bindings match commands by
''' instance, so a handler registered for one instance never sees another. MyCommands is the owner
''' type of every command.
''' </summary>
Public Module MyCommands

    Private copyURLCommand As RoutedUICommand = Nothing
    Private viewInBrowserCommand As RoutedUICommand = Nothing

    Private loadMoreTitlesCommand As RoutedUICommand = Nothing
    ''' <summary>
    ''' These start as Nothing, and the matching property creates each command on first access.
    ''' </summary>
    Private loadAllCommand As RoutedCommand = Nothing
    Private focusFindFieldCommand As RoutedCommand = Nothing
    Private HidefindFieldCommand As RoutedCommand = Nothing
    Private FilterByCategoryCommand As RoutedCommand = Nothing

    Public ReadOnly Property FilterByCategory As RoutedCommand
        Get
            If FilterByCategoryCommand Is Nothing Then
                FilterByCategoryCommand = New RoutedCommand("FilterByCategory", GetType(MyCommands))
            End If
            Return FilterByCategoryCommand
        End Get
    End Property
    Public ReadOnly Property HidefindField As RoutedCommand
        Get
            If HidefindFieldCommand Is Nothing Then
                HidefindFieldCommand = New RoutedCommand("HidefindField", GetType(MyCommands))
            End If
            Return HidefindFieldCommand
        End Get
    End Property

    ''' <summary>
    ''' RoutedUICommand also carries display text, which bound menu items can use as their label.
    ''' The second argument is the command name.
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
    ''' A plain RoutedCommand carries a name but no display text.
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
