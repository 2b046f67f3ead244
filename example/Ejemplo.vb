''' <summary>
''' What a caller does with the library, against the service that the settings name: catalogue,
''' quote, recalculation, save, issue and print.
''' Arguments: product id, brand, submodel, year, package (Amplia, Limitada, RespCivil) and payment
''' form (Anual, Semestral, Trimestral, Mensual).
''' </summary>
Module Ejemplo

    ''' <summary>
    ''' Runs each step in order because each needs something the step before returned: the product
    ''' name, the vehicle key, the quoted value and the quote number. The first failure stops the
    ''' run and returns 1 through Falla; reaching the end returns 0.
    ''' </summary>
    Function Main(ByVal args As String()) As Integer
        ' A missing positional argument takes its default, so running with no arguments quotes
        ' product 1, NISSAN VERSA 2022, Amplia, paid Mensual.
        Dim arg = Function(i As Integer, omision As String) If(args.Length > i, args(i), omision)
        ' The product id is converted from its number to a cProducto, and that same number is sent
        ' again as CveProducto.
        Dim prod As cProducto = CInt(arg(0, "1"))
        Dim anio As Integer = CInt(arg(3, "2022")), paquete As String = arg(4, "Amplia"), pago As String = arg(5, "Mensual")
        Dim c As Cotizador = Cotizador.Instancia()
        ' Every call of this run shares this timestamped name, and the library logs each call
        ' under it (the tests look for entries such as CotizarReq- followed by the name).
        Dim num As String = "EJEMPLO-" & Date.Now.ToString("yyyyMMddHHmmss")
        ' Each call writes the service's message into resp, and Falla prints it.
        Dim resp As String = ""
        Dim tk As New Token With {.Producto = prod, .CveProducto = CInt(prod), .CveMarca = arg(1, "NISSAN"), .CveModelo = arg(2, "VERSA")}

        ' GetProducto reports a failure with an empty name, while the catalogue calls that follow
        ' return Nothing.
        Dim nombre As String = c.GetProducto(num, tk, resp)
        If String.IsNullOrEmpty(nombre) Then Return Falla("GetProducto", resp)
        Console.WriteLine("Producto: " & nombre)
        Dim marcas = c.GetMarca(num, tk, resp)
        If marcas Is Nothing Then Return Falla("GetMarca", resp)
        For Each m In marcas
            Console.WriteLine("Marcas " & m.nombre & ": " & String.Join(", ", m.marcas.Select(Function(x) x.nombre)))
        Next
        Dim modelos = c.GetModelo(num, tk, resp)
        If modelos Is Nothing Then Return Falla("GetModelo", resp)
        For Each m In modelos
            Console.WriteLine("Submarcas " & m.nombre & ": " & String.Join(", ", m.submarcas.Select(Function(x) x.nombre)))
        Next
        Dim versiones = c.GetVersion(num, tk, resp)
        If versiones Is Nothing Then Return Falla("GetVersion", resp)
        For Each v In versiones
            Console.WriteLine("Versión " & v.nombre & ": " & String.Join(", ", v.modelosVehiculo.Select(Function(x) x.anio & " " & x.claveElmevia)))
        Next
        ' The first version, in the service's order, that has a model of the requested year
        ' supplies the vehicle key. If no version has that year, the run stops before quoting.
        Dim modelo As datav = versiones.SelectMany(Function(v) v.modelosVehiculo).FirstOrDefault(Function(x) x.anio = anio)
        If modelo Is Nothing Then Return Falla("Modelo " & anio, "no está en las versiones")

        ' A taxi takes the taxi category, use and service labels. Every other product uses the
        ' private-car labels.
        Dim taxi As Boolean = prod = cProducto.Taxi
        ' Respuesta with value 0 adds no vehicle-value answer, so the quote stays on commercial
        ' value. Paquete needs the exact caller name; any other spelling gives an empty package
        ' label.
        Dim plan As New Plan With {.nombreProducto = nombre, .claveIntermediario = "", .nombreCategoria = If(taxi, Custom.CategoriaTaxi, Custom.Categoria),
            .codigoPostal = "06600", .municipio = "CUAUHTEMOC", .estado = "CIUDAD DE MEXICO", .claveElmevia = modelo.claveElmevia, .anio = modelo.anio,
            .nombreUso = If(taxi, Custom.UsoTaxi, Custom.UsoParticular), .nombreServicio = If(taxi, Custom.ServicioPrivado, Custom.ServicioParticular),
            .respuestas = Custom.Respuesta(0, "H"), .nombrePaquete = Custom.Paquete(paquete)}
        Dim pre As PreCotizacion = c.Cotizar(num, plan, "", resp)
        If pre Is Nothing Then Return Falla("Cotizar", resp)
        ' The quoted commercial value becomes the insured sum for material damage and total theft
        ' below, so the recalculation covers the value that was quoted.
        Dim valor As Integer = pre.data.polizas(0).certificado.vehiculo.valorComercial
        Console.WriteLine("Cotizar: " & modelo.descripcion & " " & modelo.anio & ", valor " & valor & ", plan " & plan.nombrePaquete & ", prima total " & pre.data.polizas(0).resumenCotizacion.primaTotal)

        Dim sumas As New Sumas
        sumas.DañosMateriales.SumaAsegurada = valor : sumas.DañosMateriales.Deducible = 5
        sumas.RoboTotal.SumaAsegurada = valor : sumas.RoboTotal.Deducible = 10
        sumas.ResponsabilidadCivil.SumaAsegurada = 3000000
        sumas.GastosMedicos.SumaAsegurada = 200000
        sumas.MuerteConductor.SumaAsegurada = 100000
        sumas.RespCivil.Extencion = 3000000
        ' Serializing the Plan and reading it back as a PreCotizacionReq copies every field whose
        ' JSON name matches. The recalculation therefore describes the same vehicle and place.
        Dim recalculo As PreCotizacionReq = JObject.FromObject(plan).ToObject(Of PreCotizacionReq)()
        ' Coberturas builds the items from the sums for this package and product. CustomTests show
        ' the extra index appended for Amplia on the main rating, left out for taxis and for
        ' Limitada, and an unknown package giving no items.
        recalculo.items = Custom.Coberturas(sumas, paquete, prod, 59)
        recalculo.nombreVigencia = Custom.Vigencia
        ' Pago maps Anual to PAGO ÚNICO and the other names to their upper-case form. Any other
        ' name gives an empty string.
        recalculo.nombreFormaPago = Custom.Pago(pago)
        pre = c.Recalcular(num, recalculo, "", resp)
        If pre Is Nothing Then Return Falla("Recalcular", resp)
        Dim resumen As Resumen = pre.data.polizas(0).resumenCotizacion
        Console.WriteLine("Recalcular: " & recalculo.items.Count & " coberturas, " & resumen.nombreFormaPago & ", prima neta " & resumen.primaNeta & ", prima total " & resumen.primaTotal)
        For Each o In pre.data.polizas(0).opcionesPago
            Console.WriteLine("  " & o.nombreFormaPago & ": primer pago " & o.primaPrimerPago & ", subsecuentes " & o.primaPagoSubsecuente)
        Next

        ' A second round trip carries the recalculated items, term and payment form into the save
        ' request, and then the summary and the prospect are added to it.
        Dim guardar As CotizacionReq = JObject.FromObject(recalculo).ToObject(Of CotizacionReq)()
        guardar.resumenCotizacion = resumen
        guardar.prospecto = New Prospecto With {.tipoPersona = "FISICA", .nombre = "JUAN", .apellidoPaterno = "PEREZ"}
        Dim cot As Cotizacion = c.Guardar(num, guardar, "", resp)
        If cot Is Nothing Then Return Falla("Guardar", resp)
        ' Emission and printing both identify the deal by this quote number, not by the policy
        ' number.
        Dim numCot As String = cot.data.polizas(0).numCotizacion
        Console.WriteLine("Guardar: cotización " & numCot & ", vigente hasta " & cot.data.polizas(0).fechaVigenciaCotizacion.ToShortDateString())

        ' The start date is sent as yyyy-MM-dd text.
        Dim emitir As New EmisionReq With {.numCotizacion = numCot,
            .vehiculoEmision = New VehiculoEmision With {.numPlaca = "ABC1234", .numSerie = "3N1CN7AD5ZK123456", .numMotor = "HR16123456"},
            .contratante = New Cliente With {.tipoPersona = "FISICA", .nombre = "JUAN", .apellidoPaterno = "PEREZ", .sexo = "MASCULINO"},
            .conductoCobro = New Cobro With {.conducto = "EFECTIVO"}, .emision = New EmisionDat With {.fechaInicioVigencia = Date.Today.ToString("yyyy-MM-dd")}}
        Dim emi As Emision = c.Emitir(num, emitir, "", resp)
        If emi Is Nothing Then Return Falla("Emitir", resp)
        Console.WriteLine("Emitir: póliza " & emi.data.polizas(0).numPoliza & ", " & emi.data.polizas(0).recibos.Count & " recibos")

        ' Printing needs only the product and the quote number, so a fresh Token is used instead
        ' of the catalogue one.
        Dim imp As Impresion = c.Imprimir(num, New Token With {.Producto = prod, .Cotizacion = numCot}, resp)
        If imp Is Nothing Then Return Falla("Imprimir", resp)
        Console.WriteLine("Imprimir:")
        Console.WriteLine(imp.data.cotizacion)
        Return 0
    End Function

    ''' <summary>
    ''' Prints which step failed along with the service's message, and returns 1, which Main passes
    ''' on as the process exit code.
    ''' </summary>
    Function Falla(ByVal paso As String, ByVal resp As String) As Integer
        Console.WriteLine(paso & " falló: " & resp)
        Return 1
    End Function

End Module
