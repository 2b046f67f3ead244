''' <summary>
''' Defines a policy record with its nested parts, plus integer code enums. Poliza holds a policy's
''' dates, identifiers and names, and nests a Recibo list, a Conducto, a Resumen and a Certificado,
''' which in turn holds a Vehiculo. Service, use and category appear only as name strings, so no
''' property here stores an enum code.
''' </summary>
Public Enum cProducto

    AutResidente = 1
    CaResidente = 2
    ''' <summary>
    ''' Codes jump from 2 to 16, so a value can't be used as a list position.
    ''' </summary>
    Taxi = 16

End Enum

Public Class Poliza

    Public Property vigencia As String
    Public Property usuarioEmisor As String
    Public Property numPoliza As String
    Public Property numOficina As String
    Public Property codigoPostal As String
    Public Property fechaInicioVigencia As Date
    Public Property nombreMunicipio As String
    ''' <summary>
    ''' Stays Nothing until a list is assigned, so callers must check it before looping.
    ''' </summary>
    Public Property recibos As List(Of Recibo)
    Public Property fechaEmision As Date
    Public Property fechaFinVigencia As Date
    Public Property conductoCobro As Conducto
    Public Property certificado As Certificado
    Public Property nombreProducto As String
    Public Property fechaCotizacion As Date
    Public Property nombreEstado As String
    Public Property moneda As String
    Public Property usuario As String
    Public Property resumenCotizacion As Resumen
    Public Property claveIntermediario As String
    Public Property numCotizacion As String
    Public Property fechaVigenciaCotizacion As Date
    Public Property nombreCategoria As String

End Class

Public Class Conducto

    Public Property conducto As String

End Class

Public Class Certificado

    Public Property nombrePlan As String
    Public Property vehiculo As Vehiculo

End Class

Public Enum cServicio

    Particular = 1

End Enum

Public Enum cUso

    Particular = 1
    ''' <summary>
    ''' Declared out of numeric order, so Enum.GetValues returns Particular, Utilitario, Socio (1,
    ''' 32, 37).
    ''' </summary>
    Socio = 37
    Utilitario = 32

End Enum

Public Class Vehiculo

    Public Property nombreServicio As String
    Public Property numMotor As String
    Public Property pasajeros As Integer
    ''' <summary>
    ''' Held as Integer, so amounts are whole numbers up to 2,147,483,647.
    ''' </summary>
    Public Property valorNuevo As Integer
    Public Property nombreVehiculo As String
    Public Property nombreUso As String
    Public Property numPlaca As String
    Public Property valorComercial As Integer
    Public Property claveElmevia As String
    Public Property nombreTipoValor As String
    Public Property numSerie As String
    Public Property anio As Integer

End Class

Public Enum cCategoria

    Residente = 1
    Regularizados = 2
    Descontinuados = 3

End Enum
