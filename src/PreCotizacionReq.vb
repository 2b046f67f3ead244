''' <summary>
''' PreCotizacionReq carries the same fields as Plan plus coverage items, term, discount and payment
''' method, and CotizacionReq repeats all of these and adds the summary, prospect and reference.
''' </summary>
Public Class PreCotizacionReq
    Public Property nombreProducto As String
    Public Property claveIntermediario As String
    Public Property nombreCategoria As String
    Public Property codigoPostal As String
    Public Property municipio As String
    Public Property estado As String
    Public Property claveElmevia As String
    Public Property anio As Integer
    Public Property nombreUso As String
    Public Property nombreServicio As String
    Public Property respuestas As List(Of respuesta)
    Public Property nombrePaquete As String
    Public Property items As List(Of Coberturas)
    Public Property nombreVigencia As String
    Public Property valorDescuento As Integer
    Public Property nombreFormaPago As String
End Class
