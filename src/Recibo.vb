''' <summary>
''' Amounts use Decimal to avoid binary rounding and dates use Date; nothing computes importeTotal
''' from primaNeta, iva, montoDerecho or montoRecargo.
''' </summary>
Public Class Recibo
    Public Property numero As Integer
    Public Property importeTotal As Decimal
    Public Property iva As Decimal
    Public Property fechaVencimiento As Date
    Public Property fechaFinPeriodo As Date
    Public Property montoDerecho As Decimal
    Public Property fechaInicioPeriodo As Date
    Public Property montoRecargo As Decimal
    Public Property referencia As String
    Public Property primaNeta As Decimal
End Class
