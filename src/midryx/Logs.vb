Namespace Global.midryx
''' <summary>
''' One shared log: each entry (time, name, text) is appended to Logs/yyyyMMdd.log beside the program.
''' </summary>
Public Class Logs
    Private Shared _instancia As New Logs
    Private ReadOnly carpeta As String = Path.Combine(AppContext.BaseDirectory, "Logs")

    Public Shared Function Instancia() As Logs
        Return _instancia
    End Function

    Public Sub Log(ByVal nombre As String, ByVal texto As String)
        SyncLock Me
            Directory.CreateDirectory(carpeta)
            File.AppendAllText(Path.Combine(carpeta, Date.Today.ToString("yyyyMMdd") & ".log"),
                               Date.Now.ToString("HH:mm:ss.fff") & vbTab & nombre & vbTab & texto & Environment.NewLine)
        End SyncLock
    End Sub
End Class
End Namespace
