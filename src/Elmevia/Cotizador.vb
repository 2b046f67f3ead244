' Wraps a remote JSON web service behind one shared Cotizador instance. Catalog lookups (product,
' brand, submarca, vehicle versions) and policy printing go through GET_, while quoting,
' recalculating, saving and issuing go through POST_. Both send the same credentials and headers
' built from a configuration object created once. Every public call logs the request and raw
' response under a key built from the quote number. It reports failure by returning Nothing (or ""
' in GetProducto) and leaving the error text in the ByRef Resp argument.
Imports Elmevia.obj
Imports Newtonsoft.Json
Imports System.Net
Imports System.IO
Imports System.Text

Namespace Global.Elmevia
Public Class Cotizador
    ''' <summary>
    ''' Source of the base URL, credentials, header values, default office, agent key and discount
    ''' used by every request this instance makes.
    ''' </summary>
    Dim cfig As Elmevia.Configuracion
    Private url As String
    ''' <summary>
    ''' Created on the first Instancia call and reused afterwards, so all callers share one
    ''' configuration object.
    ''' </summary>
    Private Shared _instancia As Cotizador

    ''' <summary>
    ''' Protected so outside code must go through Instancia; the configuration is loaded here, once
    ''' per instance.
    ''' </summary>
    Protected Sub New()
        cfig = New Elmevia.Configuracion
    End Sub

    Public Shared Function Instancia() As Cotizador
        If _instancia Is Nothing Then
            _instancia = New Cotizador()
        End If
        Return _instancia
    End Function

    'Funciones 
    Public Function GetProducto(ByVal NoCotizacion As String, ByVal Req As obj.Token, ByRef Resp As String) As String
        ' Returns the nombre of the catalog product whose id equals Req.Producto. Resp first
        ' receives the raw body and then, on failure, the service message or exception text. The
        ' result is Nothing when the HTTP call fails or the service reports code 0, and "" when an
        ' exception is caught.
        Try
            midryx.Logs.Instancia().Log("ProductoReq-" + NoCotizacion, Req.Producto)
            ' An empty Req.Oficina falls back to the configured numOficina for the office header;
            ' the same rule appears in every public call.
            If GET_(cfig.URL + "/producto", Resp, IIf(Req.Oficina = "", cfig.numOficina, Req.Oficina)) = False Then Return Nothing
            midryx.Logs.Instancia().Log("ProductoRes-" + NoCotizacion, Resp)
            Dim _Resp As obj.Producto = JsonConvert.DeserializeObject(Of obj.Producto)(Resp)
            ' A codigoOperacion of 0 is treated as a failure reported by the service, so its
            ' mensaje replaces the raw body in Resp.
            If _Resp.operacion.codigoOperacion = 0 Then
                Resp = _Resp.operacion.mensaje
                Return Nothing
            End If
            ' If no product matches, indexing the empty list throws and the catch below returns an
            ' empty string.
            Return _Resp.data.productos.FindAll(Function(p) p.id = Req.Producto)(0).nombre
        Catch ex As Exception
            Resp = ex.Message
            midryx.Logs.Instancia().Log("ProductoErr-" + NoCotizacion, Resp)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Returns the brand groups for the product key, e.g. CveProducto "A1" requests
    ''' /producto/A1/marca. The log entry records Req.Producto, not the key used in the URL.
    ''' </summary>
    Public Function GetMarca(ByVal NoCotizacion As String, ByVal Req As obj.Token, ByRef Resp As String) As List(Of obj.Marcas)
        Try
            midryx.Logs.Instancia().Log("MarcaReq-" + NoCotizacion, Req.Producto)
            If GET_(cfig.URL + String.Format("/producto/{0}/marca", Req.CveProducto), Resp, IIf(Req.Oficina = "", cfig.numOficina, Req.Oficina)) = False Then Return Nothing
            midryx.Logs.Instancia().Log("MarcaRes-" + NoCotizacion, Resp)
            Dim _Resp As obj.Marca = JsonConvert.DeserializeObject(Of obj.Marca)(Resp)
            If _Resp.operacion.codigoOperacion = 0 Then
                Resp = _Resp.operacion.mensaje
                Return Nothing
            End If
            Return _Resp.data.categorias
        Catch ex As Exception
            Resp = ex.Message
            midryx.Logs.Instancia().Log("MarcaErr-" + NoCotizacion, Resp)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Needs both CveProducto and CveMarca, which fill the /producto/{0}/marca/{1}/submarca path.
    ''' </summary>
    Public Function GetModelo(ByVal NoCotizacion As String, ByVal Req As obj.Token, ByRef Resp As String) As List(Of obj.Modelos)
        Try
            midryx.Logs.Instancia().Log("ModeloReq-" + NoCotizacion, Req.CveMarca)
            If GET_(cfig.URL + String.Format("/producto/{0}/marca/{1}/submarca", Req.CveProducto, Req.CveMarca), Resp, IIf(Req.Oficina = "", cfig.numOficina, Req.Oficina)) = False Then Return Nothing
            midryx.Logs.Instancia().Log("ModeloRes-" + NoCotizacion, Resp)
            Dim _Resp As obj.Modelo = JsonConvert.DeserializeObject(Of obj.Modelo)(Resp)
            If _Resp.operacion.codigoOperacion = 0 Then
                Resp = _Resp.operacion.mensaje
                Return Nothing
            End If
            Return _Resp.data.categorias
        Catch ex As Exception
            Resp = ex.Message
            midryx.Logs.Instancia().Log("ModeloErr-" + NoCotizacion, Resp)
            Return Nothing
        End Try
    End Function
    Public Function GetVersion(ByVal NoCotizacion As String, ByVal Req As obj.Token, ByRef Resp As String) As List(Of obj.Versiones)
        Try
            midryx.Logs.Instancia().Log("VersionReq-" + NoCotizacion, Req.CveModelo)
            ' Unlike the earlier lookups, brand and submarca travel as query-string values rather
            ' than path segments.
            If GET_(cfig.URL + String.Format("/producto/{0}/vehiculo?nombreMarca={1}&nombreSubmarca={2}", Req.CveProducto, Req.CveMarca, Req.CveModelo), Resp, IIf(Req.Oficina = "", cfig.numOficina, Req.Oficina)) = False Then Return Nothing
            midryx.Logs.Instancia().Log("VersionRes-" + NoCotizacion, Resp)
            Dim _Resp As obj.Version = JsonConvert.DeserializeObject(Of obj.Version)(Resp)
            If _Resp.operacion.codigoOperacion = 0 Then
                Resp = _Resp.operacion.mensaje
                Return Nothing
            End If
            Return _Resp.data.categorias
        Catch ex As Exception
            Resp = ex.Message
            midryx.Logs.Instancia().Log("VersionErr-" + NoCotizacion, Resp)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the deserialized PreCotizacion typed as Object. A blank claveIntermediario is filled
    ''' with the configured agent before the request is serialized.
    ''' </summary>
    Public Function Cotizar(ByVal NoCotizacion As String, ByVal Req As obj.Plan, ByVal Oficina As String, ByRef Resp As String) As Object
        If Req.claveIntermediario = "" Then Req.claveIntermediario = cfig.Agente
        Try
            midryx.Logs.Instancia().Log("CotizarReq-" + NoCotizacion, JsonConvert.SerializeObject(Req))
            If POST_(cfig.URL + "/auto/cotizacion", JsonConvert.SerializeObject(Req), Resp, IIf(Oficina = "", cfig.numOficina, Oficina)) = False Then Return Nothing
            midryx.Logs.Instancia().Log("CotizarRes-" + NoCotizacion, Resp)
            Dim _Resp As obj.PreCotizacion = JsonConvert.DeserializeObject(Of obj.PreCotizacion)(Resp)
            If _Resp.operacion.codigoOperacion = 0 Then
                Resp = _Resp.operacion.mensaje
                Return Nothing
            End If
            Return _Resp
        Catch ex As Exception
            Resp = ex.Message
            midryx.Logs.Instancia().Log("CotizarErr-" + NoCotizacion, Resp)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Besides defaulting claveIntermediario, always overwrites valorDescuento with the configured
    ''' discount, so any caller value is ignored.
    ''' </summary>
    Public Function Recalcular(ByVal NoCotizacion As String, ByVal Req As obj.PreCotizacionReq, ByVal Oficina As String, ByRef Resp As String) As obj.PreCotizacion
        If Req.claveIntermediario = "" Then Req.claveIntermediario = cfig.Agente
        Req.valorDescuento = cfig.Descuento
        Try
            midryx.Logs.Instancia().Log("PreCotizarReq-" + NoCotizacion, JsonConvert.SerializeObject(Req))
            If POST_(cfig.URL + "/auto/recalcular/cotizacion", JsonConvert.SerializeObject(Req), Resp, IIf(Oficina = "", cfig.numOficina, Oficina)) = False Then Return Nothing
            midryx.Logs.Instancia().Log("PreCotizarRes-" + NoCotizacion, Resp)
            Dim _Resp As obj.PreCotizacion = JsonConvert.DeserializeObject(Of obj.PreCotizacion)(Resp)
            If _Resp.operacion.codigoOperacion = 0 Then
                Resp = _Resp.operacion.mensaje
                Return Nothing
            End If
            Return _Resp
        Catch ex As Exception
            Resp = ex.Message
            midryx.Logs.Instancia().Log("PreCotizarErr-" + NoCotizacion, Resp)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same defaulting as Recalcular, but the result is a Cotizacion. Log keys reuse the Cotizar
    ''' prefixes, so the two calls share log names.
    ''' </summary>
    Public Function Guardar(ByVal NoCotizacion As String, ByVal Req As obj.CotizacionReq, ByVal Oficina As String, ByRef Resp As String) As obj.Cotizacion
        If Req.claveIntermediario = "" Then Req.claveIntermediario = cfig.Agente
        Req.valorDescuento = cfig.Descuento
        Try
            midryx.Logs.Instancia().Log("CotizarReq-" + NoCotizacion, JsonConvert.SerializeObject(Req))
            If POST_(cfig.URL + "/auto/guardar/cotizacion", JsonConvert.SerializeObject(Req), Resp, IIf(Oficina = "", cfig.numOficina, Oficina)) = False Then Return Nothing
            midryx.Logs.Instancia().Log("CotizarRes-" + NoCotizacion, Resp)
            Dim _Resp As obj.Cotizacion = JsonConvert.DeserializeObject(Of obj.Cotizacion)(Resp)
            If _Resp.operacion.codigoOperacion = 0 Then
                Resp = _Resp.operacion.mensaje
                Return Nothing
            End If
            Return _Resp
        Catch ex As Exception
            Resp = ex.Message
            midryx.Logs.Instancia().Log("CotizarErr-" + NoCotizacion, Resp)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sends Req unchanged: no agent or discount defaults are applied before issuing.
    ''' </summary>
    Public Function Emitir(ByVal NoCotizacion As String, ByVal Req As obj.EmisionReq, ByVal Oficina As String, ByRef Resp As String) As obj.Emision
        Try
            midryx.Logs.Instancia().Log("EmitirReq-" + NoCotizacion, JsonConvert.SerializeObject(Req))
            If POST_(cfig.URL + "/auto/poliza", JsonConvert.SerializeObject(Req), Resp, IIf(Oficina = "", cfig.numOficina, Oficina)) = False Then Return Nothing
            midryx.Logs.Instancia().Log("EmitirRes-" + NoCotizacion, Resp)
            Dim _Resp As obj.Emision = JsonConvert.DeserializeObject(Of obj.Emision)(Resp)
            If _Resp.operacion.codigoOperacion = 0 Then
                Resp = _Resp.operacion.mensaje
                Return Nothing
            End If
            Return _Resp
        Catch ex As Exception
            Resp = ex.Message
            midryx.Logs.Instancia().Log("EmitirErr-" + NoCotizacion, Resp)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The path segment is Req.Cotizacion, while the logged request value is Req.Producto.
    ''' </summary>
    Public Function Imprimir(ByVal NoCotizacion As String, ByVal Req As obj.Token, ByRef Resp As String) As obj.Impresion
        Try
            midryx.Logs.Instancia().Log("ImprimirReq-" + NoCotizacion, Req.Producto)
            If GET_(cfig.URL + String.Format("/impresion/poliza/{0}", Req.Cotizacion), Resp, IIf(Req.Oficina = "", cfig.numOficina, Req.Oficina)) = False Then Return Nothing
            midryx.Logs.Instancia().Log("ImprimirRes-" + NoCotizacion, Resp)
            Dim _Resp As obj.Impresion = JsonConvert.DeserializeObject(Of obj.Impresion)(Resp)
            If _Resp.operacion.codigoOperacion = 0 Then
                Resp = _Resp.operacion.mensaje
                Return Nothing
            End If
            Return _Resp
        Catch ex As Exception
            Resp = ex.Message
            midryx.Logs.Instancia().Log("ImprimirErr-" + NoCotizacion, Resp)
            Return Nothing
        End Try
    End Function
    'Comunicacion 
    Protected Function POST_(ByVal url As String, ByVal jsonContent As String, ByRef respuesta As String, ByVal Oficina As String) As Boolean
        ' With a zero configured discount, the exact text "valorDescuento":0, is cut from the JSON
        ' so the field is omitted. For example, {"a":1,"valorDescuento":0,"b":2} becomes
        ' {"a":1,"b":2}. The match needs the trailing comma and no spaces, so a last-position
        ' field stays in place.
        If cfig.Descuento = 0 Then jsonContent = jsonContent.Replace("""valorDescuento"":0,", "")
        Dim request As HttpWebRequest = WebRequest.Create(url)
        request.Method = "POST"
        ' TimeMaxCot is read as seconds and converted to the milliseconds Timeout expects, e.g. 30
        ' gives 30000.
        request.Timeout = midryx.General.TimeMaxCot * 1000
        Dim _Cred As CredentialCache = New CredentialCache()
        ' Credentials are registered for this exact URI under the Basic scheme. HttpWebRequest
        ' sends them in answer to an authentication challenge rather than up front.
        _Cred.Add(New Uri(url), "Basic", New NetworkCredential(cfig.USER, cfig.PASS))
        request.Credentials = _Cred
        ' The custom headers carry the configured user, the chosen office and the configured
        ' nombreRamo on each request.
        request.Headers("usuario") = cfig.Usuario
        request.Headers("numOficina") = Oficina
        request.Headers("nombreRamo") = cfig.nombreRamo
        ' The body is written only when there is content. ContentLength is the UTF-8 byte count,
        ' not the character count, so "ñ" adds 2.
        If jsonContent <> "" Then
            Dim byteContent As Byte() = New UTF8Encoding().GetBytes(jsonContent)
            request.ContentLength = byteContent.Length
            request.ContentType = "application/json; charset=utf-8"
            Using writer As Stream = request.GetRequestStream()
                writer.Write(byteContent, 0, byteContent.Length)
            End Using
        End If
        ' Only reading the response is guarded here. Errors while building the request or writing
        ' the body propagate to the public caller's own Try.
        Try
            ' GetResponse throws a WebException on non-success status codes, so the error body is
            ' not read. respuesta gets the exception message and False makes the caller return
            ' Nothing without logging a response.
            Using httpResponse As HttpWebResponse = request.GetResponse(), reader As New StreamReader(httpResponse.GetResponseStream())
                respuesta = reader.ReadToEnd
            End Using
            Return True
        Catch ex As Exception
            respuesta = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Mirrors POST_ with the same timeout, credentials and headers, but sends no body and applies
    ''' no discount stripping.
    ''' </summary>
    Protected Function GET_(ByVal url As String, ByRef respuesta As String, ByVal Oficina As String) As Boolean
        Dim request As HttpWebRequest = WebRequest.Create(url)
        request.Method = "GET"
        request.Timeout = midryx.General.TimeMaxCot * 1000
        Dim _Cred As CredentialCache = New CredentialCache()
        _Cred.Add(New Uri(url), "Basic", New NetworkCredential(cfig.USER, cfig.PASS))
        request.Credentials = _Cred
        request.Headers("usuario") = cfig.Usuario
        request.Headers("numOficina") = Oficina
        request.Headers("nombreRamo") = cfig.nombreRamo
        Try
            Using httpResponse As HttpWebResponse = request.GetResponse(), reader As New StreamReader(httpResponse.GetResponseStream())
                respuesta = reader.ReadToEnd
            End Using
            Return True
        Catch ex As Exception
            respuesta = ex.Message
            Return False
        End Try
    End Function

End Class
End Namespace
