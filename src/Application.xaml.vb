''' <summary>
''' Holds a shared table of six category codes, each with a counter starting at zero, and exposes
''' metadata of the running assembly, built anew on every read.
''' </summary>
Public Class Application

    Public Shared categoryCodesCounters As New Dictionary(Of UInteger, UInteger)() From {
        {11679, 0},
        {8, 0},
        {1, 0},
        {163, 0},
        {179, 0},
        {11065, 0}
    }

    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()>
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
