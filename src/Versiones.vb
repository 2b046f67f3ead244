''' <summary>
''' Versiones holds an id and a name with its vehicle models as datav records, each carrying a
''' claveElmevia.
''' </summary>
Public Class Versiones
    Public Property id As Integer
    Public Property nombre As String
    Public Property modelosVehiculo As List(Of datav)
End Class
Public Class datav
    Public Property anio As Integer
    Public Property descripcion As String
    Public Property marca As String
    Public Property submarca As String
    Public Property claveElmevia As String

End Class
