''' <summary>
''' Plan holds the product, intermediary, vehicle, location, use, service and package fields that
''' PreCotizacionReq and CotizacionReq repeat field for field, and respuesta is the
''' statement-and-answer item carried in their respuestas lists.
''' </summary>
Public Class Plan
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
End Class
Public Class respuesta

    ''' <summary>
    ''' This is the only constructor, so each respuesta must be given its statement, value and
    ''' index.
    ''' </summary>
    Public Sub New(ByVal enunciado As String, ByVal valor As String, ByVal indice As Integer)
        Me.enunciado = enunciado
        Me.valor = valor
        Me.indice = indice
    End Sub
    Public Property enunciado As String
    Public Property valor As String
    Public Property indice As Integer

End Class
