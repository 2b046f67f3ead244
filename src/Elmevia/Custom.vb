' Converts the caller's plan keys ("Amplia", "Limitada", "RespCivil") and payment keys into fixed
' catalog texts, and builds the answer and coverage lists for a quote. Paquete and Coberturas take
' the same plan keys, so a new plan has to be added to both or it maps to "" and to an empty list.
' Respuesta turns a vehicle value and sex into answer entries, leaving out the entries whose input
' is empty. Coberturas picks one of two sets of coverage ids, one when the product is Taxi and one
' otherwise, and fills amounts from the Sumas argument. The module keeps no state; the only shared
' values are the public constants.
Imports Elmevia.obj
#Region "Imports"

Imports Elmevia

#End Region

Namespace Global.Elmevia
Public Module Custom

    Public Const Categoria As String = "AUTOS RESIDENTES"
    ''' <summary>
    ''' ServicioParticular and UsoParticular hold the same text, so changing one does not change the
    ''' other.
    ''' </summary>
    Public Const ServicioParticular As String = "PARTICULAR"
    Public Const UsoParticular As String = "PARTICULAR"
    Public Const UsoSocio As String = "SOCIO CONDUCTOR U"
    Public Const UsoUtilitario As String = "UTILITARIO"
    Public Const Vigencia As String = "ANUAL"

    ''' <summary>
    ''' This second group carries the Taxi-named texts, kept apart from the group above.
    ''' </summary>
    Public Const CategoriaTaxi As String = "AUTOMOVILES RESIDENTES"
    Public Const ServicioPrivado As String = "PUBLICO LOCAL"
    Public Const UsoTaxi As String = "TAXI"

    ''' <summary>
    ''' Unknown or Nothing keys fall to Case Else and return "", because VB compares Nothing with a
    ''' string as "".
    ''' </summary>
    Public Function Paquete(ByVal Tpo As String) As String
        Select Case Tpo
            Case "Amplia" : Return "INTEGRAL"
            Case "Limitada" : Return "PROTEGIDO"
            Case "RespCivil" : Return "PREVENTIVO"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Only "Anual" changes wording, to "PAGO ÚNICO"; the other three keys return their upper-case
    ''' form, and anything else returns "".
    ''' </summary>
    Public Function Pago(ByVal Tpo As String) As String
        Select Case Tpo
            Case "Anual" : Return "PAGO ÚNICO"
            Case "Semestral" : Return "SEMESTRAL"
            Case "Trimestral" : Return "TRIMESTRAL"
            Case "Mensual" : Return "MENSUAL"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' For example, Valor 250000 and Sexo "M" give three entries: type "5", the value 250000, and
    ''' "FEMENINO".
    ''' </summary>
    Public Function Respuesta(ByVal Valor As Integer, _
                              ByVal Sexo As String) As List(Of obj.respuesta)

        Dim lst As New List(Of obj.respuesta)

        ' A zero Valor sends type "1" and no value entry; any other value sends "5" and the entry
        ' on the next line.
        lst.Add(New obj.respuesta("TIPO VALOR VEHICULO", If(Valor = 0, "1", "5"), 0))
        If Valor <> 0 Then lst.Add(New obj.respuesta("VALOR DE VEHICULO", Valor, 3))
        ' An empty or Nothing Sexo adds no entry; "H" gives MASCULINO and every other non-empty
        ' text gives FEMENINO.
        If Sexo <> "" Then lst.Add(New obj.respuesta("INDIQUE EL SEXO DEL ASEGURADO", If(Sexo = "H", "MASCULINO", "FEMENINO"), 10))

        Return lst

    End Function

    ''' <summary>
    ''' Cob is read for every known Tpo, so a Nothing Cob throws NullReferenceException unless Tpo
    ''' is unknown. Sust is read only in the non-Taxi "Amplia" case.
    ''' </summary>
    Public Function Coberturas(ByVal Cob As Sumas, _
                               ByVal Tpo As String, _
                               ByVal Prod As obj.cProducto, _
                               ByVal Sust As Integer) As List(Of obj.Coberturas)

        Dim lst As New List(Of obj.Coberturas)

        ' The Taxi branch uses its own id range (943–978 plus 1376–1379), separate from the ids in
        ' the Else branch.
        If Prod = obj.cProducto.Taxi Then
            Select Case Tpo
                Case "Amplia"
                    lst.Add(New obj.Coberturas(943, True, "DAÑOS MATERIALES", Cob.DañosMateriales.SumaAsegurada, Cob.DañosMateriales.Deducible))
                    ' Rotura de cristales takes literal amounts (0 and 20) in every branch, not
                    ' values from Cob.
                    lst.Add(New obj.Coberturas(944, True, "ROTURA DE CRISTALES", 0, 20))
                    lst.Add(New obj.Coberturas(945, True, "ROBO TOTAL", Cob.RoboTotal.SumaAsegurada, Cob.RoboTotal.Deducible))
                    lst.Add(New obj.Coberturas(946, True, "RESPONSABILIDAD CIVIL DAÑOS A TERCEROS", Cob.ResponsabilidadCivil.SumaAsegurada))
                    lst.Add(New obj.Coberturas(950, True, "GASTOS MÉDICOS CONDUCTOR", Cob.GastosMedicos.SumaAsegurada))
                    ' Responsabilidad civil viajero is fixed at 5000 in all three Taxi plans.
                    lst.Add(New obj.Coberturas(951, True, "RESPONSABILIDAD CIVIL VIAJERO", 5000))
                    lst.Add(New obj.Coberturas(1376, True, "ASISTENCIA JURÍDICA"))
                    lst.Add(New obj.Coberturas(952, True, "ASISTENCIA TAXI"))
                    lst.Add(New obj.Coberturas(948, True, "MUERTE DEL CONDUCTOR X ACCID. AUTOM.", Cob.MuerteConductor.SumaAsegurada))
                    ' This is the only Taxi entry built with False as its second argument.
                    lst.Add(New obj.Coberturas(953, False, "PÉRDIDA DE CUENTA", 9000))
                ' Limitada drops daños materiales, rotura de cristales and pérdida de cuenta from
                ' the Amplia list and uses a different id for each coverage it keeps.
                Case "Limitada"
                    lst.Add(New obj.Coberturas(964, True, "ROBO TOTAL", Cob.RoboTotal.SumaAsegurada, Cob.RoboTotal.Deducible))
                    lst.Add(New obj.Coberturas(965, True, "RESPONSABILIDAD CIVIL DAÑOS A TERCEROS", Cob.ResponsabilidadCivil.SumaAsegurada))
                    lst.Add(New obj.Coberturas(969, True, "GASTOS MÉDICOS CONDUCTOR", Cob.GastosMedicos.SumaAsegurada))
                    lst.Add(New obj.Coberturas(970, True, "RESPONSABILIDAD CIVIL VIAJERO", 5000))
                    lst.Add(New obj.Coberturas(1378, True, "ASISTENCIA JURÍDICA"))
                    lst.Add(New obj.Coberturas(971, True, "ASISTENCIA TAXI"))
                    lst.Add(New obj.Coberturas(967, True, "MUERTE DEL CONDUCTOR X ACCID. AUTOM.", Cob.MuerteConductor.SumaAsegurada))
                ' RespCivil also drops robo total, so its first entry is the third-party liability
                ' coverage.
                Case "RespCivil"
                    lst.Add(New obj.Coberturas(972, True, "RESPONSABILIDAD CIVIL DAÑOS A TERCEROS", Cob.ResponsabilidadCivil.SumaAsegurada))
                    lst.Add(New obj.Coberturas(976, True, "GASTOS MÉDICOS CONDUCTOR", Cob.GastosMedicos.SumaAsegurada))
                    lst.Add(New obj.Coberturas(977, True, "RESPONSABILIDAD CIVIL VIAJERO", 5000))
                    lst.Add(New obj.Coberturas(1379, True, "ASISTENCIA JURÍDICA"))
                    lst.Add(New obj.Coberturas(978, True, "ASISTENCIA TAXI"))
                    lst.Add(New obj.Coberturas(974, True, "MUERTE DEL CONDUCTOR X ACCID. AUTOM.", Cob.MuerteConductor.SumaAsegurada))
            End Select
        Else 'TARIFICADOR PRINCIPAL 
            ' The same plan keys choose the list here. A coverage shared by plans still has a
            ' separate id in each one, for example asistencia jurídica is 50, 89 or 105.
            Select Case Tpo
                Case "Amplia"
                    lst.Add(New obj.Coberturas(43, True, "DAÑOS MATERIALES", Cob.DañosMateriales.SumaAsegurada, Cob.DañosMateriales.Deducible))
                    lst.Add(New obj.Coberturas(44, True, "ROTURA DE CRISTALES", 0, 20))
                    lst.Add(New obj.Coberturas(45, True, "ROBO TOTAL", Cob.RoboTotal.SumaAsegurada, Cob.RoboTotal.Deducible))
                    lst.Add(New obj.Coberturas(46, True, "RESPONSABILIDAD CIVIL DAÑOS A TERCEROS", Cob.ResponsabilidadCivil.SumaAsegurada))
                    lst.Add(New obj.Coberturas(47, True, "GASTOS MÉDICOS OCUPANTES", Cob.GastosMedicos.SumaAsegurada))
                    ' The extension amount comes from Cob.RespCivil.Extencion, a different member
                    ' from Cob.ResponsabilidadCivil used two lines above.
                    lst.Add(New obj.Coberturas(48, True, "EXTENSIÓN DE RESPONSABILIDAD CIVIL", Cob.RespCivil.Extencion))
                    lst.Add(New obj.Coberturas(50, True, "ASISTENCIA JURÍDICA"))
                    lst.Add(New obj.Coberturas(51, True, "ASISTENCIA VEHICULAR"))
                    ' The entries built with False also carry fixed amounts such as 100000 or 1
                    ' rather than values from Cob.
                    lst.Add(New obj.Coberturas(1628, False, "PROTECCIÓN EN ESTADOS UNIDOS", 100000))
                    lst.Add(New obj.Coberturas(53, True, "MUERTE DEL CONDUCTOR X ACCID. AUTOM.", Cob.MuerteConductor.SumaAsegurada))
                    lst.Add(New obj.Coberturas(54, False, "SERVICIOS PREMIUM", 1))
                    lst.Add(New obj.Coberturas(55, False, "AUTO SUSTITUTO POR ROBO TOTAL", 12000))
                    lst.Add(New obj.Coberturas(56, False, "AUTO SUSTITUTO POR PÉRDIDA TOTAL DM", 6000))
                    lst.Add(New obj.Coberturas(57, False, "ELIMINAR DEDUC./DEVOL. PRIMA PT X DM"))
                    lst.Add(New obj.Coberturas(58, False, "ELIMINAR DEDUC./DEVOL. PRIMA X ROBO T"))
                    lst.Add(New obj.Coberturas(62, False, "RC OCUPANTES", 300000))
                    lst.Add(New obj.Coberturas(63, False, "SERVICIOS FUNERARIOS", 1))
                    lst.Add(New obj.Coberturas(5202, False, "ROBO PARCIAL", 100000))
                    lst.Add(New obj.Coberturas(5208, False, "LLANTA SEGURA", 100000))
                    lst.Add(New obj.Coberturas(5214, False, "VALOR GARANTIZADO", 10000))
                    ' The id here comes from the caller through Sust, while every other id in this
                    ' method is a literal.
                    lst.Add(New obj.Coberturas(Sust, False, "AUTO SUSTITUTO POR PÉRDIDA PARCIAL DM", 6000))
                ' Limitada has no daños materiales, cristales, pérdida-total-DM substitute car, DM
                ' deductible removal or parcial-DM entry, so its list is shorter than Amplia's.
                Case "Limitada"
                    lst.Add(New obj.Coberturas(84, True, "ROBO TOTAL", Cob.RoboTotal.SumaAsegurada, Cob.RoboTotal.Deducible))
                    lst.Add(New obj.Coberturas(85, True, "RESPONSABILIDAD CIVIL DAÑOS A TERCEROS", Cob.ResponsabilidadCivil.SumaAsegurada))
                    lst.Add(New obj.Coberturas(86, True, "GASTOS MÉDICOS OCUPANTES", Cob.GastosMedicos.SumaAsegurada))
                    lst.Add(New obj.Coberturas(87, True, "EXTENSIÓN DE RESPONSABILIDAD CIVIL", Cob.RespCivil.Extencion))
                    lst.Add(New obj.Coberturas(89, True, "ASISTENCIA JURÍDICA"))
                    lst.Add(New obj.Coberturas(90, True, "ASISTENCIA VEHICULAR"))
                    lst.Add(New obj.Coberturas(1630, False, "PROTECCIÓN EN ESTADOS UNIDOS", 100000))
                    lst.Add(New obj.Coberturas(92, True, "MUERTE DEL CONDUCTOR X ACCID. AUTOM.", Cob.MuerteConductor.SumaAsegurada))

                    lst.Add(New obj.Coberturas(93, False, "SERVICIOS PREMIUM", 1))
                    lst.Add(New obj.Coberturas(94, False, "AUTO SUSTITUTO POR ROBO TOTAL", 12000))
                    lst.Add(New obj.Coberturas(95, False, "ELIMINAR DEDUC./DEVOL. PRIMA X ROBO T"))
                    lst.Add(New obj.Coberturas(99, False, "RC OCUPANTES", 300000))
                    lst.Add(New obj.Coberturas(100, False, "SERVICIOS FUNERARIOS", 1))
                    lst.Add(New obj.Coberturas(5204, False, "ROBO PARCIAL", 100000))
                    lst.Add(New obj.Coberturas(5210, False, "LLANTA SEGURA", 100000))
                    lst.Add(New obj.Coberturas(5216, False, "VALOR GARANTIZADO", 10000))
                ' RespCivil keeps only the liability, medical, assistance, death, US protection,
                ' RC ocupantes and funeral entries.
                Case "RespCivil"
                    lst.Add(New obj.Coberturas(101, True, "RESPONSABILIDAD CIVIL DAÑOS A TERCEROS", Cob.ResponsabilidadCivil.SumaAsegurada))
                    lst.Add(New obj.Coberturas(102, True, "GASTOS MÉDICOS OCUPANTES", Cob.GastosMedicos.SumaAsegurada))
                    lst.Add(New obj.Coberturas(103, True, "EXTENSIÓN DE RESPONSABILIDAD CIVIL", Cob.RespCivil.Extencion))
                    lst.Add(New obj.Coberturas(105, True, "ASISTENCIA JURÍDICA"))
                    lst.Add(New obj.Coberturas(106, True, "ASISTENCIA VEHICULAR"))
                    lst.Add(New obj.Coberturas(1632, False, "PROTECCIÓN EN ESTADOS UNIDOS", 100000))
                    lst.Add(New obj.Coberturas(108, True, "MUERTE DEL CONDUCTOR X ACCID. AUTOM.", Cob.MuerteConductor.SumaAsegurada))
                    lst.Add(New obj.Coberturas(111, False, "RC OCUPANTES", 300000))
                    lst.Add(New obj.Coberturas(112, False, "SERVICIOS FUNERARIOS", 1))
            End Select
        End If

        ' If Tpo matches none of the cases in the chosen branch, the list comes back empty instead
        ' of Nothing.
        Return lst

    End Function

End Module
End Namespace
