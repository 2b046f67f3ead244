''' <summary>
''' Pairs two keys with Integer percentages; nothing bounds their range or sum.
''' </summary>
Public Class Comision
    Public Property claveIntermediario2 As String
    Public Property porcentajeIntermediario2 As Integer
    Public Property claveIntermediario3 As String
    Public Property porcentajeIntermediario3 As Integer
End Class
