''' <summary>
''' Pairs an Operacion value with a Polizas wrapper holding a policy list.
''' </summary>
Public Class Emision

    Public Property data As Polizas
    Public Property operacion As Operacion

End Class

Public Class Polizas

    Public Property polizas As List(Of Poliza)

End Class
