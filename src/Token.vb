''' <summary>
''' Holds the office, numeric product id and text keys that identify a catalog selection or a quote
''' to print.
''' </summary>
Public Class Token
    Public Property Oficina As String
    Public Property Producto As Integer
    Public Property CveProducto As String
    Public Property CveMarca As String
    Public Property CveModelo As String
    Public Property Cotizacion As String
End Class
