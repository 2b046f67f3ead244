''' <summary>
''' Pins how Custom turns the caller's words into the service's labels, and the coverage lists it
''' builds. Paquete and Pago translate exact names and give an empty string for any other. Respuesta
''' builds the answers list from a vehicle value and a sex letter. Coberturas takes amounts from a
''' Sumas and chooses its items by package and product. These tests call Custom directly and need no
''' service.
''' </summary>
Public Class CustomTests

    <Fact>
    Public Sub PaqueteDaLaEtiquetaDelServicio()
        Assert.Equal("INTEGRAL", Custom.Paquete("Amplia"))
        Assert.Equal("PROTEGIDO", Custom.Paquete("Limitada"))
        Assert.Equal("PREVENTIVO", Custom.Paquete("RespCivil"))
        ' Matching is exact, so lower case gives an empty label.
        Assert.Equal("", Custom.Paquete("amplia"))
    End Sub

    <Fact>
    Public Sub PagoDaLaFormaDePago()
        Assert.Equal("PAGO ÚNICO", Custom.Pago("Anual"))
        Assert.Equal("SEMESTRAL", Custom.Pago("Semestral"))
        Assert.Equal("TRIMESTRAL", Custom.Pago("Trimestral"))
        Assert.Equal("MENSUAL", Custom.Pago("Mensual"))
        Assert.Equal("", Custom.Pago("Bimestral"))
    End Sub

    <Fact>
    Public Sub RespuestaSinValorNiSexoDaSoloElTipo()
        Dim lst = Custom.Respuesta(0, "")
        Assert.Equal("TIPO VALOR VEHICULO", Assert.Single(lst).enunciado)
        ' With value 0 and no sex letter, only the value-type answer remains, and it is valued 1.
        Assert.Equal("1", lst(0).valor)
    End Sub

    <Fact>
    Public Sub RespuestaConValorYSexoDaTresEntradas()
        Dim lst = Custom.Respuesta(250000, "H")
        ' A nonzero value changes the value type to 5 and adds the value itself, giving answers at
        ' indices 0, 3 and 10.
        Assert.Equal({"5", "250000", "MASCULINO"}, lst.Select(Function(r) r.valor))
        Assert.Equal({0, 3, 10}, lst.Select(Function(r) r.indice))
        ' Lower-case h is not read as H, so it gives FEMENINO.
        Assert.Equal("FEMENINO", Custom.Respuesta(0, "h")(1).valor)
    End Sub

    ''' <summary>
    ''' Material damage and theft get different sums so the tests can tell which item took which.
    ''' Medical expenses and driver death stay at 0.
    ''' </summary>
    Private Function Sumas() As Sumas
        Dim s As New Sumas
        s.DañosMateriales.SumaAsegurada = 250000 : s.DañosMateriales.Deducible = 5
        s.RoboTotal.SumaAsegurada = 240000 : s.RoboTotal.Deducible = 10
        s.ResponsabilidadCivil.SumaAsegurada = 3000000
        s.RespCivil.Extencion = 1000000
        Return s
    End Function

    <Fact>
    Public Sub CoberturasDeTaxiUsanSusCodigosYNoSust()
        Dim lst = Custom.Coberturas(Sumas(), "Amplia", cProducto.Taxi, 777)
        Assert.Equal(10, lst.Count)
        ' Taxi items use their own indices: 943 comes first and takes the material-damage sum and
        ' deductible, and 945 takes the theft sum.
        Assert.Equal(943, lst(0).indice)
        Assert.Equal(250000D, lst(0).montoSumaAsegurada)
        Assert.Equal(5D, lst(0).montoDeducible)
        Assert.Equal(240000D, lst.Single(Function(c) c.indice = 945).montoSumaAsegurada)
        Assert.DoesNotContain(lst, Function(c) c.indice = 777)
        Assert.Equal(972, Custom.Coberturas(Sumas(), "RespCivil", cProducto.Taxi, 777)(0).indice)
    End Sub

    <Fact>
    Public Sub CoberturasDelTarificadorPrincipalUsanSustSoloEnAmplia()
        Dim amplia = Custom.Coberturas(Sumas(), "Amplia", cProducto.AutResidente, 777)
        Assert.Equal(21, amplia.Count)
        ' On the main rating, Amplia gives 21 items with the extra index last, and index 48 takes
        ' the liability extension.
        Assert.Equal(777, amplia.Last().indice)
        Assert.Equal(1000000D, amplia.Single(Function(c) c.indice = 48).montoSumaAsegurada)
        Dim limitada = Custom.Coberturas(Sumas(), "Limitada", cProducto.CaResidente, 777)
        ' Limitada starts at index 84 and leaves the extra index out.
        Assert.Equal(84, limitada(0).indice)
        Assert.DoesNotContain(limitada, Function(c) c.indice = 777)
    End Sub

    <Fact>
    Public Sub CoberturasDeUnPaqueteDesconocidoDanUnaListaVacia()
        Assert.Empty(Custom.Coberturas(Sumas(), "Total", cProducto.Taxi, 777))
        Assert.Empty(Custom.Coberturas(Sumas(), "Total", cProducto.AutResidente, 777))
    End Sub

End Class
