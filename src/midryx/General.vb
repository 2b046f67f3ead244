Namespace Global.midryx
Public Module General
    ''' <summary>
    ''' The time limit of a call to the web service, in seconds.
    ''' </summary>
    Public TimeMaxCot As Integer = 30
End Module
End Namespace
