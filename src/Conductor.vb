''' <summary>
''' Holds five String values that the constructor copies unchecked into same-named properties;
''' declaring it removes the implicit parameterless constructor, so each New Conductor must pass all
''' five values, though properties stay writable.
''' </summary>
Public Class Conductor
    Public Property nombre As String
    Public Property apellidoPaterno As String
    Public Property apellidoMaterno As String
    Public Property sexo As String
    Public Property numeroLicencia As String

    Public Sub New(ByVal nombre As String,
                   ByVal apellidoPaterno As String,
                   ByVal apellidoMaterno As String,
                   ByVal sexo As String,
                   ByVal numeroLicencia As String)
        Me.nombre = nombre
        Me.apellidoPaterno = apellidoPaterno
        Me.apellidoMaterno = apellidoMaterno
        Me.sexo = sexo
        Me.numeroLicencia = numeroLicencia
    End Sub

End Class
