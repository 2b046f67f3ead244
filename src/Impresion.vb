''' <summary>
''' Pairs an Operacion value with a CotizacionImp wrapping one cotizacion string.
''' </summary>
Public Class Impresion

    Public Property data As CotizacionImp
    Public Property operacion As Operacion

End Class

Public Class CotizacionImp

    Public Property cotizacion As String

End Class
