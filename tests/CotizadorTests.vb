''' <summary>
''' Each call of the shared Cotizador against the stand-in for the insurer's service, which these
''' tests start once themselves.
''' </summary>
Public Class CotizadorTests

    ''' <summary>
    ''' resp receives the service's message after each call, and the failure tests read it.
    ''' </summary>
    Private ReadOnly c As Cotizador = Cotizador.Instancia()
    Private resp As String = ""

    Shared Sub New()
        Try
            Aseguradora.Servicio.Iniciar()
        Catch ex As Net.HttpListenerException
            ' The stand-in started from the README already answers at that address.
        End Try
    End Sub

    ''' <summary>
    ''' Quotes vehicle NI10122 of 2022, which the GetVersion test finds in the catalogue. A blank
    ''' intermediary key is the default.
    ''' </summary>
    Private Shared Function NuevoPlan(Optional ByVal clave As String = "") As Plan
        Return New Plan With {.nombreProducto = "AUTOS RESIDENTES", .claveIntermediario = clave, .nombreCategoria = Custom.Categoria,
            .codigoPostal = "06600", .municipio = "CUAUHTEMOC", .estado = "CIUDAD DE MEXICO", .claveElmevia = "NI10122", .anio = 2022,
            .nombreUso = Custom.UsoParticular, .nombreServicio = Custom.ServicioParticular, .respuestas = Custom.Respuesta(0, "H"),
            .nombrePaquete = Custom.Paquete("Limitada")}
    End Function

    ''' <summary>
    ''' Builds the request as JSON so the same body can be read as a PreCotizacionReq or a
    ''' CotizacionReq. It holds two items and a quarterly payment form.
    ''' </summary>
    Private Shared Function Recalculo(Of T)() As T
        Dim r As JObject = JObject.FromObject(NuevoPlan())
        r("items") = JArray.FromObject({New Coberturas(84, True, "ROBO TOTAL", 250000, 10), New Coberturas(85, True, "RESPONSABILIDAD CIVIL", 1000000)})
        r("nombreFormaPago") = Custom.Pago("Trimestral")
        Return r.ToObject(Of T)()
    End Function

    Private Function Guardada() As PolizaCot
        Return c.Guardar("T-GUARDAR", Recalculo(Of CotizacionReq)(), "", resp).data.polizas(0)
    End Function

    Private Shared Function Registro() As String
        ' Joins every file in Logs, from all days and all runs, so the tests search only for names
        ' made unique per test.
        Return String.Concat(Directory.GetFiles(Path.Combine(AppContext.BaseDirectory, "Logs")).Select(AddressOf File.ReadAllText))
    End Function

    Private Function Emitida(Optional ByVal num As String = "T-EMITIR") As Poliza
        Dim req As New EmisionReq With {.numCotizacion = Guardada().numCotizacion, .conductoCobro = New Cobro With {.conducto = "EFECTIVO"},
            .vehiculoEmision = New VehiculoEmision With {.numPlaca = "ABC1234", .numSerie = "3N1CN7AD5ZK123456", .numMotor = "HR16"},
            .conductores = New List(Of Conductor) From {New Conductor("ANA", "LOPEZ", "RUIZ", "F", "0123456")}}
        Return c.Emitir(num, req, "", resp).data.polizas(0)
    End Function

    <Fact>
    Public Sub GetProductoDaElNombreDelProducto()
        Assert.Equal("TAXI", c.GetProducto("T-PRODUCTO", New Token With {.Producto = cProducto.Taxi}, resp))
    End Sub

    <Fact>
    Public Sub GetMarcaDaLasMarcasDelProducto()
        Dim cats = c.GetMarca("T-MARCA", New Token With {.CveProducto = "1"}, resp)
        Assert.Equal({"NISSAN", "VOLKSWAGEN", "PONTIAC"}, cats.SelectMany(Function(m) m.marcas).Select(Function(m) m.nombre))
    End Sub

    <Fact>
    Public Sub GetModeloDaLasSubmarcasDeLaMarca()
        Dim cats = c.GetModelo("T-MODELO", New Token With {.CveProducto = "1", .CveMarca = "VOLKSWAGEN"}, resp)
        Assert.Equal("JETTA", Assert.Single(Assert.Single(cats).submarcas).nombre)
    End Sub

    <Fact>
    Public Sub GetVersionDaLosModelosPorVersion()
        Dim vers = c.GetVersion("T-VERSION", New Token With {.CveProducto = "1", .CveMarca = "NISSAN", .CveModelo = "VERSA"}, resp)
        Assert.Equal({"SENSE", "EXCLUSIVE"}, vers.Select(Function(v) v.nombre))
        Assert.Equal("NI10122", vers(0).modelosVehiculo.Single(Function(m) m.anio = 2022).claveElmevia)
    End Sub

    <Fact>
    Public Sub CotizarDevuelveLaCotizacionDelServicio()
        Dim pre As PreCotizacion = c.Cotizar("T-COTIZAR", NuevoPlan(), "", resp)
        Dim pol As PrePoliza = pre.data.polizas(0)
        Assert.Equal("PROTEGIDO", pol.certificado.nombrePlan)
        Assert.Equal("NI10122", pol.certificado.vehiculo.claveElmevia)
        Assert.Equal(7500D, pol.resumenCotizacion.primaNeta)
    End Sub

    <Fact>
    Public Sub RecalcularCobraLasCoberturasPedidas()
        Dim pol As PrePoliza = c.Recalcular("T-RECALCULAR", Recalculo(Of PreCotizacionReq)(), "", resp).data.polizas(0)
        Assert.Equal({84, 85}, pol.certificado.items.Select(Function(i) i.indice))
        ' 7000 is 2% of the 250000 theft sum, which has a deductible (5000), plus 0.2% of the
        ' 1000000 liability sum, given without a deductible (2000). This holds only while the
        ' discount sent is zero.
        Assert.Equal(7000D, pol.resumenCotizacion.primaNeta)
        Assert.Equal("TRIMESTRAL", pol.resumenCotizacion.nombreFormaPago)
    End Sub

    <Fact>
    Public Sub GuardarDaUnNumeroDeCotizacion()
        Dim cot As PolizaCot = Guardada()
        Assert.NotEmpty(cot.numCotizacion)
        Assert.True(cot.fechaVigenciaCotizacion > Date.Today)
    End Sub

    <Fact>
    Public Sub EmitirDaLaPolizaDeLaCotizacion()
        Dim num As String = "T-EMITIR-" & Guid.NewGuid().ToString("N")
        Dim pol As Poliza = Emitida(num)
        Assert.NotEmpty(pol.numPoliza)
        Assert.Equal("ABC1234", pol.certificado.vehiculo.numPlaca)
        Assert.Equal(4, pol.recibos.Count)
        Dim log As String = Registro()
        ' Single needs exactly one log line with this name, which is why the number includes a
        ' GUID. The log is the only place the driver's licence can be seen.
        Assert.Contains("""numeroLicencia"":""0123456""", log.Split(vbLf).Single(Function(l) l.Contains(vbTab & "EmitirReq-" & num & vbTab)))
    End Sub

    <Fact>
    Public Sub ImprimirDaLaPolizaComoTexto()
        Dim pol As Poliza = Emitida()
        ' Printing finds the policy by its quote number.
        Dim imp As Impresion = c.Imprimir("T-IMPRIMIR", New Token With {.Cotizacion = pol.numCotizacion}, resp)
        Assert.Contains("PÓLIZA " & pol.numPoliza, imp.data.cotizacion)
        Assert.Contains("ABC1234", imp.data.cotizacion)
    End Sub

    <Fact>
    Public Sub UnRechazoDelServicioDaNothingConSuMensaje()
        Assert.Null(c.GetMarca("T-RECHAZO", New Token With {.CveProducto = "99"}, resp))
        Assert.Equal("Producto 99 no encontrado", resp)
    End Sub

    <Fact>
    Public Sub GetProductoSinCoincidenciaDaCadenaVacia()
        ' An unknown product gives an empty name rather than Nothing, with the reason left in
        ' resp.
        Assert.Equal("", c.GetProducto("T-SINPRODUCTO", New Token With {.Producto = 99}, resp))
        Assert.NotEmpty(resp)
    End Sub

    <Fact>
    Public Sub LaClaveDeIntermediarioEnBlancoSeTomaDeLaConfiguracion()
        Dim pre As PreCotizacion = c.Cotizar("T-AGENTE", NuevoPlan(""), "", resp)
        Assert.Equal(New Configuracion().Agente, pre.data.polizas(0).claveIntermediario)
        pre = c.Cotizar("T-AGENTE", NuevoPlan("555"), "", resp)
        Assert.Equal("555", pre.data.polizas(0).claveIntermediario)
    End Sub

    <Fact>
    Public Sub LasEntradasLleganAlLogConSusNombres()
        ' The GUID keeps earlier runs' log lines from matching. The last assertion checks that no
        ' error entry was written for this call.
        Dim num As String = "T-LOG-" & Guid.NewGuid().ToString("N")
        c.Cotizar(num, NuevoPlan(), "", resp)
        Dim log As String = Registro()
        Assert.Contains(vbTab & "CotizarReq-" & num & vbTab & "{", log)
        Assert.Contains(vbTab & "CotizarRes-" & num & vbTab & "{", log)
        Assert.DoesNotContain("CotizarErr-" & num, log)
    End Sub

End Class
