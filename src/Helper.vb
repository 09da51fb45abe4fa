''' <summary>
''' Gives typed access to the application's main window and ends the process if there is none.
''' </summary>
Module Helper

    Public ReadOnly Property MainWindowObject() As MainWindow
        Get
            If Application.Current.MainWindow Is Nothing Then Environment.Exit(0)
            Return (CType(Application.Current.MainWindow, MainWindow))
        End Get
    End Property

End Module
