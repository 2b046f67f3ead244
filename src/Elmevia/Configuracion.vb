Namespace Global.Elmevia
''' <summary>
''' The library's settings, read once from Configuracion.json beside the built assembly.
''' </summary>
Public Class Configuracion
    Public Property URL As String
    Public Property USER As String
    Public Property PASS As String
    Public Property Usuario As String
    Public Property numOficina As String
    Public Property nombreRamo As String
    Public Property Agente As String
    Public Property Descuento As Integer

    ''' <summary>
    ''' Each New reads the file again from the folder of the assembly that defines this class, not
    ''' from the working directory. Keys missing from the JSON leave their properties at Nothing or
    ''' 0.
    ''' </summary>
    Public Sub New()
        Dim archivo As String = Path.Combine(Path.GetDirectoryName(GetType(Configuracion).Assembly.Location), "Configuracion.json")
        JsonConvert.PopulateObject(File.ReadAllText(archivo), Me)
    End Sub
End Class
End Namespace
