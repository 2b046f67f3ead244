''' <summary>
''' Plain response containers for a JSON web service. Each top-level wrapper (Producto, Marca,
''' Modelo, Version) pairs a data payload with an Operacion carrying a status code and message.
''' Products come as one flat list of id/nombre items. Brands and models come grouped in categorias,
''' where each group holds its own id and nombre plus a nested list of id/nombre items.
''' </summary>
Public Class Operacion
    Public Property mensaje As String
    Public Property codigoOperacion As Integer
End Class

Public Class data
    Public Property id As Integer
    Public Property nombre As String
End Class
#Region "Productos"
Public Class Producto
    Public Property data As Productos
    Public Property operacion As Operacion
End Class
Public Class Productos
    Public Property productos As List(Of data)
End Class
#End Region
#Region "Marcas"
Public Class Marca
    Public Property data As CategoriaMr
    Public Property operacion As Operacion
End Class
Public Class CategoriaMr
    Public Property categorias As List(Of Marcas)
End Class
Public Class Marcas
    Public Property id As Integer
    Public Property nombre As String
    ''' <summary>
    ''' Brand items sit under marcas here, while Modelos keeps the same shape but names its nested
    ''' list submarcas.
    ''' </summary>
    Public Property marcas As List(Of data)
End Class
#End Region
#Region "Modelos"
Public Class Modelo
    Public Property data As CategoriaMd
    Public Property operacion As Operacion
End Class
Public Class CategoriaMd
    Public Property categorias As List(Of Modelos)
End Class
Public Class Modelos
    Public Property id As Integer
    Public Property nombre As String
    Public Property submarcas As List(Of data)
End Class
#End Region
#Region "Versiones"
Public Class Version
    Public Property data As CategoriaVr
    Public Property operacion As Operacion
End Class
Public Class CategoriaVr
    Public Property categorias As List(Of Versiones)
End Class
#End Region
