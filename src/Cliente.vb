''' <summary>
''' Holds identifying data as String properties plus a nested Domicilio and a list of Contacto; with
''' no defaults, domicilio and formasContacto stay Nothing until assigned.
''' </summary>
Public Class Cliente

    Public Property tipoPersona As String
    Public Property rfc As String
    Public Property fechaNacimiento As String
    Public Property curp As String
    Public Property nombre As String
    Public Property apellidoPaterno As String
    Public Property apellidoMaterno As String
    Public Property razonSocial As String
    Public Property estadoCivil As String
    Public Property sexo As String
    Public Property domicilio As Domicilio
    Public Property sic As String
    Public Property formasContacto As List(Of Contacto)

End Class
