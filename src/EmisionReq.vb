''' <summary>
''' Gathers one request from a numeric numCotizacion, a few strings and nested objects; contratante
''' and asegurado share the Cliente type, and each nested reference stays Nothing until a caller
''' assigns it.
''' </summary>
Public Class EmisionReq

    Public Property numCotizacion As Integer
    Public Property vehiculoEmision As VehiculoEmision
    Public Property nombreBeneficiario As String
    Public Property areaDepartamento As String
    Public Property numInventario As String
    Public Property referencia As String
    Public Property nombreServicio As String
    Public Property contratante As Cliente
    Public Property asegurado As Cliente
    Public Property conductores As List(Of Conductor)
    Public Property emision As EmisionDat
    Public Property conductoCobro As Cobro
    Public Property compartirComision As Comision

End Class
