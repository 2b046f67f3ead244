''' <summary>
''' Holds four vehicle identifiers as plain strings with no format checks.
''' </summary>
Public Class VehiculoEmision
    Public Property numPlaca As String
    Public Property numSerie As String
    Public Property numMotor As String
    Public Property nciRepuve As String
End Class
