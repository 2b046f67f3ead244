Public Class CotizacionReq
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
    ''' <summary>
    ''' Each respuesta is built from its statement text, its answer value and its index; respuesta
    ''' is declared in Plan.vb.
    ''' </summary>
    Public Property respuestas As List(Of respuesta)
    Public Property nombrePaquete As String
    ''' <summary>
    ''' Coverage lines for the quote, each a Coberturas entry with its index, enabled flag, type
    ''' name and amounts.
    ''' </summary>
    Public Property items As List(Of Coberturas)
    Public Property nombreVigencia As String
    ''' <summary>
    ''' Held as an Integer, so only whole-number discount values can be set.
    ''' </summary>
    Public Property valorDescuento As Integer
    Public Property nombreFormaPago As String
    Public Property resumenCotizacion As Resumen
    Public Property prospecto As Prospecto
    Public Property referencia As String
End Class
''' <summary>
''' Declaring the parameterized constructor below removes Visual Basic's implicit parameterless one,
''' so every Coberturas is created through that constructor.
''' </summary>
Public Class Coberturas
    Public Property indice As Integer
    Public Property habilitada As Boolean
    Public Property nombreTipoCobertura As String
    Public Property montoSumaAsegurada As Decimal
    Public Property montoDeducible As Decimal

    ''' <summary>
    ''' The index arrives as text and is converted with CInt, so "3" becomes 3, while text that is
    ''' not numeric throws a cast exception.
    ''' </summary>
    Public Sub New(ByVal indice As String, ByVal habilitada As Boolean, ByVal nombreTipoCobertura As String, Optional ByVal montoSumaAsegurada As Decimal = 0, Optional ByVal montoDeducible As Decimal = 0)
        Me.indice = CInt(indice)
        Me.habilitada = habilitada
        Me.nombreTipoCobertura = nombreTipoCobertura
        ' When the caller omits the sum insured or the deductible, that amount is stored as 0.
        Me.montoSumaAsegurada = montoSumaAsegurada
        Me.montoDeducible = montoDeducible
    End Sub

End Class
Public Class Prospecto
    Public Property tipoPersona As String
    Public Property titulo As String
    Public Property apellidoPaterno As String
    Public Property apellidoMaterno As String
    Public Property nombre As String
    Public Property razonSocial As String
    ''' <summary>
    ''' Each contact method is a Contacto name/value pair, whose only constructor takes both values.
    ''' </summary>
    Public Property formasContacto As List(Of Contacto)
End Class
Public Class Contacto
    Public Property nombre As String

    Public Property valor As String
    Public Sub New(ByVal nombre As String, ByVal valor As String)
        Me.nombre = nombre
        Me.valor = valor
    End Sub

End Class
