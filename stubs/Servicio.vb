' Stand-in for the insurer's web service: not the real service. It lets Elmevia.Cotizador run on
' this machine, answering the paths the library calls at the address and with the Basic
' credentials of the library's Configuracion.json, from the small catalogue in catalogo.json, and
' it keeps saved quotes and issued policies in memory only.
'
' Its own rule for premiums:
' - an enabled coverage item costs 2% of its insured sum when it has a deductible, else 0.2%; a
'   quote sent with no items costs 3% of the vehicle's value (the VALOR DE VEHICULO answer, else
'   the catalogue's commercial value);
' - primaNeta is that cost less valorDescuento percent;
' - the payment form adds a surcharge on primaNeta and sets the receipts: PAGO ÚNICO 0% in 1,
'   SEMESTRAL 4% in 2, TRIMESTRAL 6% in 4, MENSUAL 8% in 12, split evenly;
' - the first receipt also carries the 450 policy fee; each receipt pays 16% IVA on what it holds.
Public Module Servicio

    Private ReadOnly Formas As New Dictionary(Of String, Integer()) From {
        {"PAGO ÚNICO", {1, 0}}, {"SEMESTRAL", {2, 4}}, {"TRIMESTRAL", {4, 6}}, {"MENSUAL", {12, 8}}}
    Private Const Derecho As Decimal = 450D
    Private cfig As Elmevia.Configuracion
    Private catalogo As JObject
    Private ReadOnly cotizaciones As New Dictionary(Of String, PolizaCot)
    Private ReadOnly polizas As New Dictionary(Of String, Poliza)
    Private ultimaCotizacion As Integer = 5000000
    Private ultimaPoliza As Integer = 9000000

    Sub Main()
        Iniciar()
        Console.WriteLine("Stand-in for the insurer's service listening at " & cfig.URL)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Starts listening at the library's configured URL and answers requests one at a time on a
    ''' background thread.
    ''' </summary>
    Public Sub Iniciar()
        cfig = New Elmevia.Configuracion
        catalogo = JObject.Parse(File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(Servicio).Assembly.Location), "catalogo.json")))
        Dim oyente As New HttpListener
        oyente.Prefixes.Add(cfig.URL & "/")
        oyente.Start()
        Dim hilo As New Threading.Thread(Sub()
                                             Do
                                                 Atender(oyente.GetContext())
                                             Loop
                                         End Sub)
        hilo.IsBackground = True
        hilo.Start()
    End Sub

    Private Sub Atender(ByVal ctx As HttpListenerContext)
        Dim texto As String
        Try
            Dim clave As String = "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(cfig.USER & ":" & cfig.PASS))
            If ctx.Request.Headers("Authorization") <> clave Then
                ctx.Response.StatusCode = 401
                ctx.Response.AddHeader("WWW-Authenticate", "Basic realm=""aseguradora""")
                texto = ""
            Else
                texto = Responder(ctx.Request)
                If texto Is Nothing Then ctx.Response.StatusCode = 404 : texto = ""
            End If
        Catch ex As KeyNotFoundException
            texto = JsonConvert.SerializeObject(New With {.operacion = New Operacion With {.codigoOperacion = 0, .mensaje = ex.Message}})
        Catch ex As Exception
            ctx.Response.StatusCode = 500
            texto = ex.Message
        End Try
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(texto)
        ctx.Response.ContentType = "application/json; charset=utf-8"
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    Private Function Responder(ByVal req As HttpListenerRequest) As String
        Dim ruta As String = req.HttpMethod & " " & req.Url.AbsolutePath
        Dim s As String() = req.Url.AbsolutePath.Split("/"c).Select(Function(x) Uri.UnescapeDataString(x)).ToArray()
        Dim cuerpo As String = New StreamReader(req.InputStream, Encoding.UTF8).ReadToEnd()
        Select Case True
            Case ruta = "GET /producto"
                Return Ok(New With {.productos = catalogo("productos").Select(Function(p) New data With {.id = p("id"), .nombre = p("nombre")})})
            Case ruta Like "GET /producto/*/marca"
                Return Ok(New With {.categorias = Producto(s(2))("categorias")})
            Case ruta Like "GET /producto/*/marca/*/submarca"
                Dim marcas = Producto(s(2))("categorias").SelectMany(Function(c) c("marcas"))
                Dim marca = Buscar(marcas, Function(m) m("id").ToString() = s(4) OrElse m("nombre").ToString() = s(4), "Marca " & s(4) & " no encontrada")
                Return Ok(New With {.categorias = catalogo("submarcas")(marca("id").ToString())})
            Case ruta Like "GET /producto/*/vehiculo"
                Producto(s(2))
                Dim marca As String = req.QueryString("nombreMarca"), submarca As String = req.QueryString("nombreSubmarca")
                Dim lista = catalogo("vehiculos").Where(Function(v) v("marca").ToString() = marca AndAlso v("submarca").ToString() = submarca).ToList()
                If lista.Count = 0 Then Throw New KeyNotFoundException("Vehículo " & marca & " " & submarca & " no encontrado")
                Return Ok(New With {.categorias = lista.GroupBy(Function(v) v("version").ToString()).Select(Function(g, i) New Versiones With {
                    .id = i + 1, .nombre = g.Key, .modelosVehiculo = g.Select(Function(v) v.ToObject(Of datav)()).ToList()})})
            Case ruta = "POST /auto/cotizacion", ruta = "POST /auto/recalcular/cotizacion"
                Return Ok(New With {.polizas = {Cotizar(JsonConvert.DeserializeObject(Of CotizacionReq)(cuerpo), req)}})
            Case ruta = "POST /auto/guardar/cotizacion"
                Dim cot As PolizaCot = JObject.FromObject(Cotizar(JsonConvert.DeserializeObject(Of CotizacionReq)(cuerpo), req)).ToObject(Of PolizaCot)()
                ultimaCotizacion += 1
                cot.numCotizacion = ultimaCotizacion.ToString()
                cot.fechaVigenciaCotizacion = Date.Today.AddDays(30)
                cotizaciones(cot.numCotizacion) = cot
                Return Ok(New With {.polizas = {cot}})
            Case ruta = "POST /auto/poliza"
                Return Ok(New With {.polizas = {Emitir(JsonConvert.DeserializeObject(Of EmisionReq)(cuerpo), req)}})
            Case ruta Like "GET /impresion/poliza/*"
                Return Ok(New With {.cotizacion = Imprimir(Buscar(polizas.Values, Function(p) p.numCotizacion = s(3), "Póliza de la cotización " & s(3) & " no encontrada"))})
        End Select
        Return Nothing
    End Function

    Private Function Ok(ByVal data As Object) As String
        Return JsonConvert.SerializeObject(New With {.data = data, .operacion = New Operacion With {.codigoOperacion = 1, .mensaje = "OK"}})
    End Function

    ''' <summary>
    ''' The first item that meets the condition; none answers codigoOperacion 0 with the message.
    ''' </summary>
    Private Function Buscar(Of T)(ByVal lista As IEnumerable(Of T), ByVal condicion As Func(Of T, Boolean), ByVal mensaje As String) As T
        For Each x As T In lista
            If condicion(x) Then Return x
        Next
        Throw New KeyNotFoundException(mensaje)
    End Function

    Private Function Producto(ByVal id As String) As JToken
        Return Buscar(catalogo("productos"), Function(p) p("id").ToString() = id, "Producto " & id & " no encontrado")
    End Function

    ''' <summary>
    ''' The quote for a Plan, a PreCotizacionReq or a CotizacionReq, all read as a CotizacionReq.
    ''' </summary>
    Private Function Cotizar(ByVal r As CotizacionReq, ByVal req As HttpListenerRequest) As PrePoliza
        Buscar(catalogo("productos"), Function(p) p("nombre").ToString() = r.nombreProducto, "Producto " & r.nombreProducto & " no encontrado")
        Dim v As JToken = Buscar(catalogo("vehiculos"), Function(x) x("claveElmevia").ToString() = r.claveElmevia AndAlso CInt(x("anio")) = r.anio, "Vehículo " & r.claveElmevia & " " & r.anio & " no encontrado")
        Dim convenido As respuesta = If(r.respuestas, New List(Of respuesta)).Find(Function(x) x.enunciado = "VALOR DE VEHICULO")
        Dim vehiculo As VehiculoCotizacion = v.ToObject(Of VehiculoCotizacion)()
        vehiculo.nombreVehiculo = v("descripcion")
        vehiculo.nombreUso = r.nombreUso
        vehiculo.nombreServicio = r.nombreServicio
        vehiculo.nombreTipoValor = If(convenido Is Nothing, "COMERCIAL", "CONVENIDO")
        If convenido IsNot Nothing Then vehiculo.valorComercial = CInt(convenido.valor)
        Dim items As List(Of Items) = If(r.items, New List(Of Coberturas)).Select(Function(c) New Items With {
            .indice = c.indice, .habilitada = c.habilitada, .nombreTipoCobertura = c.nombreTipoCobertura,
            .montoSumaAsegurada = c.montoSumaAsegurada, .montoDeducible = c.montoDeducible,
            .montoPrima = If(c.habilitada, Math.Round(c.montoSumaAsegurada * If(c.montoDeducible > 0, 0.02D, 0.002D), 2), 0D)}).ToList()
        Dim costo As Decimal = If(r.items Is Nothing, vehiculo.valorComercial * 0.03D, items.Sum(Function(i) i.montoPrima))
        Dim neta As Decimal = Math.Round(costo * (100 - r.valorDescuento) / 100D, 2)
        Dim forma As String = If(Formas.ContainsKey(If(r.nombreFormaPago, "")), r.nombreFormaPago, "PAGO ÚNICO")
        Return New PrePoliza With {
            .vigencia = If(r.nombreVigencia, "ANUAL"), .numOficina = req.Headers("numOficina"), .usuario = req.Headers("usuario"),
            .codigoPostal = r.codigoPostal, .nombreMunicipio = r.municipio, .nombreEstado = r.estado,
            .nombreProducto = r.nombreProducto, .nombreCategoria = r.nombreCategoria, .claveIntermediario = r.claveIntermediario,
            .fechaCotizacion = Date.Now, .moneda = "PESOS",
            .certificado = New CertificadoCotizacion With {.nombrePlan = r.nombrePaquete, .vehiculo = vehiculo, .items = items},
            .resumenCotizacion = Resumir(Recibos(neta, forma, Date.Today), forma),
            .opcionesPago = Formas.Keys.Select(Function(f) Opcion(Recibos(neta, f, Date.Today), f)).ToList()}
    End Function

    ''' <summary>
    ''' The receipts of a year from inicio: primaNeta and the surcharge split evenly, the last taking
    ''' the cents left, the fee on the first, 16% IVA on each.
    ''' </summary>
    Private Function Recibos(ByVal neta As Decimal, ByVal forma As String, ByVal inicio As Date) As List(Of Recibo)
        Dim n As Integer = Formas(forma)(0)
        Dim recargo As Decimal = Math.Round(neta * Formas(forma)(1) / 100D, 2)
        Dim parte = Function(total As Decimal, i As Integer) If(i = n, total - Math.Round(total / n, 2) * (n - 1), Math.Round(total / n, 2))
        Dim lista As New List(Of Recibo)
        For i As Integer = 1 To n
            Dim rb As New Recibo With {.numero = i, .primaNeta = parte(neta, i), .montoRecargo = parte(recargo, i), .montoDerecho = If(i = 1, Derecho, 0D),
                .fechaInicioPeriodo = inicio.AddMonths((12 \ n) * (i - 1)), .fechaFinPeriodo = inicio.AddMonths((12 \ n) * i)}
            rb.iva = Math.Round((rb.primaNeta + rb.montoRecargo + rb.montoDerecho) * 0.16D, 2)
            rb.importeTotal = rb.primaNeta + rb.montoRecargo + rb.montoDerecho + rb.iva
            rb.fechaVencimiento = rb.fechaInicioPeriodo.AddDays(30)
            lista.Add(rb)
        Next
        Return lista
    End Function

    Private Function Resumir(ByVal rs As List(Of Recibo), ByVal forma As String) As Resumen
        Return New Resumen With {.nombreFormaPago = forma, .primaNeta = rs.Sum(Function(r) r.primaNeta), .montoRecargo = rs.Sum(Function(r) r.montoRecargo),
            .montoDerecho = rs.Sum(Function(r) r.montoDerecho), .iva = rs.Sum(Function(r) r.iva), .primaTotal = rs.Sum(Function(r) r.importeTotal)}
    End Function

    Private Function Opcion(ByVal rs As List(Of Recibo), ByVal forma As String) As Pago
        Return New Pago With {.nombreFormaPago = forma, .porcentajeRecargo = Formas(forma)(1), .primaTotal = rs.Sum(Function(r) r.importeTotal),
            .primaPrimerPago = rs(0).importeTotal, .primaPagoSubsecuente = If(rs.Count > 1, rs(1).importeTotal, 0D)}
    End Function

    Private Function Emitir(ByVal r As EmisionReq, ByVal req As HttpListenerRequest) As Poliza
        Dim num As String = r.numCotizacion.ToString()
        Dim pol As Poliza = JObject.FromObject(Buscar(cotizaciones.Values, Function(c) c.numCotizacion = num, "Cotización " & num & " no encontrada")).ToObject(Of Poliza)()
        Dim inicio As Date
        If r.emision Is Nothing OrElse Not Date.TryParse(r.emision.fechaInicioVigencia, inicio) Then inicio = Date.Today
        ultimaPoliza += 1
        pol.numPoliza = ultimaPoliza.ToString()
        pol.usuarioEmisor = req.Headers("usuario")
        pol.fechaEmision = Date.Now
        pol.fechaInicioVigencia = inicio
        pol.fechaFinVigencia = inicio.AddYears(1)
        If r.vehiculoEmision IsNot Nothing Then
            pol.certificado.vehiculo.numPlaca = r.vehiculoEmision.numPlaca
            pol.certificado.vehiculo.numSerie = r.vehiculoEmision.numSerie
            pol.certificado.vehiculo.numMotor = r.vehiculoEmision.numMotor
        End If
        pol.conductoCobro = New Conducto With {.conducto = r.conductoCobro?.conducto}
        pol.recibos = Recibos(pol.resumenCotizacion.primaNeta, pol.resumenCotizacion.nombreFormaPago, inicio)
        polizas(pol.numPoliza) = pol
        Return pol
    End Function

    ''' <summary>
    ''' The policy as printed text.
    ''' </summary>
    Private Function Imprimir(ByVal p As Poliza) As String
        Dim v As Vehiculo = p.certificado.vehiculo
        Dim r As Resumen = p.resumenCotizacion
        Dim t As New StringBuilder
        t.AppendLine("PÓLIZA " & p.numPoliza & "  COTIZACIÓN " & p.numCotizacion & "  " & p.nombreProducto & " / " & p.certificado.nombrePlan)
        t.AppendLine("VIGENCIA " & p.fechaInicioVigencia.ToString("dd/MM/yyyy") & " - " & p.fechaFinVigencia.ToString("dd/MM/yyyy") & "  EMITIDA POR " & p.usuarioEmisor)
        t.AppendLine("VEHÍCULO " & v.nombreVehiculo & " " & v.anio & "  PLACA " & v.numPlaca & "  SERIE " & v.numSerie & "  MOTOR " & v.numMotor)
        t.AppendLine("USO " & v.nombreUso & "  SERVICIO " & v.nombreServicio & "  VALOR " & v.nombreTipoValor & " " & v.valorComercial)
        t.AppendLine("PRIMA NETA " & r.primaNeta & "  RECARGO " & r.montoRecargo & "  DERECHO " & r.montoDerecho & "  IVA " & r.iva & "  TOTAL " & r.primaTotal & "  " & r.nombreFormaPago & " POR " & p.conductoCobro.conducto)
        For Each rb As Recibo In p.recibos
            t.AppendLine("RECIBO " & rb.numero & "  " & rb.fechaInicioPeriodo.ToString("dd/MM/yyyy") & " - " & rb.fechaFinPeriodo.ToString("dd/MM/yyyy") & "  " & rb.importeTotal)
        Next
        Return t.ToString()
    End Function

End Module
