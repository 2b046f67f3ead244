''' <summary>
''' Holds six address fields as strings, so codigoPostal and numero keep leading zeros.
''' </summary>
Public Class Domicilio
    Public Property calle As String
    Public Property numero As String
    Public Property codigoPostal As String
    Public Property estado As String
    Public Property municipio As String
    Public Property colonia As String
End Class
