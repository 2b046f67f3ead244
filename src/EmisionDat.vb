''' <summary>
''' fechaInicioVigencia stays unparsed text while horaInicioVigencia is an Integer, so date and hour
''' travel apart.
''' </summary>
Public Class EmisionDat
    Public Property numPoliza As Integer
    Public Property gerenteComercial As String
    Public Property sucursal As String
    Public Property numEmpleado As String
    Public Property fechaInicioVigencia As String
    Public Property horaInicioVigencia As Integer

End Class
