''' <summary>
''' Carries seven String properties with no checks, so mesVencimiento and anioVencimiento stay
''' separate, unparsed text.
''' </summary>
Public Class Cobro
    Public Property conducto As String
    Public Property banco As String
    Public Property numConducto As String
    Public Property tipoTarjeta As String
    Public Property mesVencimiento As String
    Public Property anioVencimiento As String
    Public Property codSeguridad As String
End Class
