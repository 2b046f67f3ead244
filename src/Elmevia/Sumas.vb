Namespace Global.Elmevia
''' <summary>
''' The sums insured that the caller chooses, read by Custom.Coberturas.
''' </summary>
Public Class Sumas
    ''' <summary>
    ''' Every Suma starts already created, so callers can set its fields directly.
    ''' </summary>
    Public Property DañosMateriales As New Suma
    Public Property RoboTotal As New Suma
    Public Property ResponsabilidadCivil As New Suma
    Public Property GastosMedicos As New Suma
    Public Property MuerteConductor As New Suma
    ''' <summary>
    ''' RespCivil holds only an extension amount and no deductible.
    ''' </summary>
    Public Property RespCivil As New Extension

    Public Class Suma
        Public Property SumaAsegurada As Decimal
        Public Property Deducible As Decimal
    End Class

    Public Class Extension
        Public Property Extencion As Decimal
    End Class
End Class
End Namespace
