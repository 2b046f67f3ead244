''' <summary>
''' Plain data holders with no behaviour, forming two nested shapes for a quotation. PreCotizacion
''' holds a PrePolizas whose list of PrePoliza entries each carries a certificate, a premium summary
''' and payment options. Cotizacion has the same layout through PolizasCot and PolizaCot. Both
''' policy kinds share CertificadoCotizacion, VehiculoCotizacion, Items and Resumen, so a change to
''' those classes affects both shapes. Nothing here checks or fills values, so callers must assign
''' lists before iterating them.
''' </summary>
Public Class PreCotizacion
    Public Property data As PrePolizas
    Public Property operacion As Operacion
End Class

''' <summary>
''' The polizas list stays Nothing until it is assigned, so code reading it must check for that
''' first.
''' </summary>
Public Class PrePolizas
    Public Property polizas As List(Of PrePoliza)
End Class
Public Class PrePoliza
    Public Property vigencia As String
    Public Property numOficina As String
    Public Property codigoPostal As String
    Public Property nombreMunicipio As String
    Public Property certificado As CertificadoCotizacion
    Public Property nombreProducto As String
    Public Property fechaCotizacion As DateTime
    Public Property nombreEstado As String
    Public Property moneda As String
    Public Property usuario As String
    Public Property resumenCotizacion As Resumen
    Public Property claveIntermediario As String
    Public Property opcionesPago As List(Of Pago)
    Public Property nombreCategoria As String
End Class
Public Class CertificadoCotizacion
    Public Property nombrePlan As String
    Public Property vehiculo As VehiculoCotizacion
    Public Property items As List(Of Items)
End Class

''' <summary>
''' Both vehicle values are Integer, unlike the Decimal amounts elsewhere, so they hold whole
''' numbers only.
''' </summary>
Public Class VehiculoCotizacion
    Public Property nombreServicio As String
    Public Property pasajeros As Integer
    Public Property valorNuevo As Integer
    Public Property nombreVehiculo As String
    Public Property nombreUso As String
    Public Property valorComercial As Integer
    Public Property claveElmevia As String
    Public Property nombreTipoValor As String
    Public Property anio As Integer
End Class

''' <summary>
''' One coverage line; its amounts are Decimal, so sums of premiums keep exact cents.
''' </summary>
Public Class Items
    Public Property leyendaDeducible As String
    Public Property indice As Integer
    Public Property montoDeducible As Decimal
    Public Property leyendaSumaAsegurada As String
    Public Property montoPrima As Decimal
    Public Property habilitada As Boolean
    Public Property obligatoria As Boolean
    Public Property montoCoaseguro As Decimal
    Public Property nombreTipoCobertura As String
    Public Property montoSumaAsegurada As Decimal
End Class

Public Class Resumen
    Public Property iva As Decimal
    Public Property nombreFormaPago As String
    Public Property montoDerecho As Decimal
    Public Property montoRecargo As Decimal
    Public Property primaTotal As Decimal
    Public Property primaNeta As Decimal
End Class
''' <summary>
''' One payment option per entry, holding the first and subsequent payment amounts alongside the
''' total.
''' </summary>
Public Class Pago
    Public Property primaPagoSubsecuente As Decimal
    Public Property porcentajeRecargo As Decimal
    Public Property nombreFormaPago As String
    Public Property primaPrimerPago As Decimal
    Public Property primaTotal As Decimal
End Class
Public Class Cotizacion
    Public Property data As PolizasCot
    Public Property operacion As Operacion
End Class
Public Class PolizasCot
    Public Property polizas As List(Of PolizaCot)
End Class
''' <summary>
''' Same layout as PrePoliza except that it lacks opcionesPago and adds fechaVigenciaCotizacion and
''' numCotizacion.
''' </summary>
Public Class PolizaCot
    Public Property vigencia As String
    Public Property numOficina As String
    Public Property codigoPostal As String
    Public Property nombreMunicipio As String
    Public Property certificado As CertificadoCotizacion
    Public Property nombreProducto As String
    Public Property fechaCotizacion As DateTime
    Public Property nombreEstado As String
    Public Property moneda As String
    Public Property usuario As String
    Public Property resumenCotizacion As Resumen
    Public Property claveIntermediario As String
    ''' <summary>
    ''' Both date properties are DateTime value types, so an unassigned one holds DateTime.MinValue
    ''' rather than Nothing.
    ''' </summary>
    Public Property fechaVigenciaCotizacion As DateTime
    Public Property numCotizacion As String
    Public Property nombreCategoria As String
End Class
