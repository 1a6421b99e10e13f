' Pruebas de la lista de chequeo del reporte de servicio (drp_chequeo, grd_chequeo y su guardado).
<Collection("sitio")>
Public Class ChequeoPruebas
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx"
    Private Const c_str_fila As String = "grd_chequeo$ctl0"
    Private ReadOnly m_sit As Sitio

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    ' El input/select/textarea de la última página con ese name, decodificado.
    Private Function f_str_control(p_str_nombre As String) As String
        Dim l_mt As Match = Regex.Match(m_sit.Pagina, "<(input|select|textarea)\b[^>]*\bname=""" & Regex.Escape(p_str_nombre) & """[^>]*>(?:.*?</\1>)?", RegexOptions.Singleline)
        Return If(l_mt.Success, WebUtility.HtmlDecode(l_mt.Value), "")
    End Function

    ' El control de la fila p_str (número de fila y nombre) de grd_chequeo.
    Private Function f_str_fila(p_str As String) As String
        Return f_str_control(c_str_fila & p_str)
    End Function

    ' Los valores de las opciones elegidas de un select.
    Private Shared Function f_str_elegidas(p_str_select As String) As String
        Return String.Join(",", Regex.Matches(p_str_select, "<option selected=""selected"" value=""(\d+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    ' Elige la lista p_str_lista en drp_chequeo (postback).
    Private Function f_str_elegir(p_str_lista As String) As String
        Return m_sit.Enviar("drp_chequeo", Sitio.f_dic("drp_chequeo", p_str_lista))
    End Function

    ' Las opciones marcadas de la lista de casillas de la fila 5 (Elementos revisados).
    Private Function f_str_marcadas() As String
        Return String.Join(",", Enumerable.Range(0, 3).Select(Function(i) f_str_fila("5$chb_valor$" & i)).Where(Function(t) t.Contains("checked")).Select(Function(t) Regex.Match(t, "value=""(\d+)""").Groups(1).Value))
    End Function

    ' Los pares (fila y nombre de grd_chequeo, valor) con el nombre completo.
    Private Shared Function f_arr_lista(ParamArray p_arr_pares() As String) As String()
        Return p_arr_pares.Select(Function(p_str, p_int) If(p_int Mod 2 = 0, c_str_fila & p_str, p_str)).ToArray()
    End Function

    <Fact>
    Public Sub OfreceLasListasSegunLaOrden()
        m_sit.NuevaSesion()
        ' the catalog's own lists, the first one loaded
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        Assert.Equal("1", f_str_elegidas(f_str_control("drp_chequeo")))
        Assert.Contains(">Prueba de arranque<", f_str_control("drp_chequeo"))
        ' catalog 11 defines none: every active list, none chosen
        Dim l_str As String = m_sit.Abrir(c_str_pagina & "?idot=700")
        Assert.Matches(">Inspección de compresor<[\s\S]*>Prueba de arranque<", f_str_control("drp_chequeo"))
        Assert.DoesNotContain("Lista retirada", f_str_control("drp_chequeo"))
        Assert.DoesNotContain("id=""grd_chequeo""", l_str)
        ' the list attached to the order, loaded
        m_sit.Abrir(c_str_pagina & "?idot=701")
        Assert.Equal("2", f_str_elegidas(f_str_control("drp_chequeo")))
        Assert.DoesNotContain("Inspección de compresor", f_str_control("drp_chequeo"))
        Assert.Contains("valinumero", f_str_fila("3$txt_valor"))
        ' no list at all (company 07): the section hides
        m_sit.NuevaSesion()
        l_str = m_sit.Abrir(c_str_pagina & "?idot=703", "tecnico700")
        Assert.DoesNotContain("drp_chequeo", l_str)
    End Sub

    <Fact>
    Public Sub ElegirUnaListaMuestraSusCamposYValores()
        m_sit.NuevaSesion()
        ' order 1, nothing stored: an input per type with the defaults
        Dim l_str As String = m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        Assert.Contains("form_datetime", f_str_fila("3$txt_valor"))
        Assert.NotEqual("", f_str_fila("3$txt_hora"))
        Assert.Equal("1", f_str_elegidas(f_str_fila("4$drp_valor")))
        Assert.Equal("4,5", f_str_marcadas())
        Assert.StartsWith("<textarea", f_str_fila("6$txt_valor"))
        Assert.Contains("valinumero", f_str_fila("7$txt_valor"))
        Assert.Equal("10", f_str_elegidas(f_str_fila("9$drp_valor")))
        ' order 702 holds values of its list: choosing it shows them
        l_str = m_sit.Abrir(c_str_pagina & "?idot=702")
        Assert.Contains("ya fue registrada", l_str)
        l_str = f_str_elegir("1")
        Assert.Contains("ya fue registrada", l_str)
        Assert.Contains("value=""Limpio""", f_str_fila("2$txt_valor"))
        Assert.Equal("3", f_str_elegidas(f_str_fila("4$drp_valor")))
        Assert.Contains("value=""Rotas""", f_str_fila("4$txtDescList"))
        Assert.Equal("6", f_str_marcadas())
        Assert.Contains("value=""88""", f_str_fila("7$txt_valor"))
    End Sub

    <Fact>
    Public Sub GuardarElReporteGuardaLaLista()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        m_sit.s_guardar(8, f_arr_lista("2$txt_valor", "Sin novedad", "3$txt_valor", "01/02/2024", "3$txt_hora", "10:30", "4$drp_valor", "2",
            "4$txtDescList", "Gastadas", "5$chb_valor$0", Nothing, "5$chb_valor$2", "6", "6$txt_valor", "Nada", "7$txt_valor", "95"))
        ' the list is now the order's, with its values
        m_sit.Abrir(c_str_pagina & "?idot=1")
        Assert.DoesNotContain("Prueba de arranque", f_str_control("drp_chequeo"))
        Dim l_str As String = f_str_elegir("1")
        Assert.Contains("ya fue registrada", l_str)
        Assert.Contains("value=""Sin novedad""", f_str_fila("2$txt_valor"))
        Assert.Contains("value=""01/02/2024""", f_str_fila("3$txt_valor"))
        Assert.Contains("value=""10:30""", f_str_fila("3$txt_hora"))
        Assert.Equal("2", f_str_elegidas(f_str_fila("4$drp_valor")))
        Assert.Contains("value=""Gastadas""", f_str_fila("4$txtDescList"))
        Assert.Equal("5,6", f_str_marcadas())
        Assert.Contains("value=""95""", f_str_fila("7$txt_valor"))
        ' a second report: the unticked option is dropped, the ticked one added
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        f_str_elegir("1")
        m_sit.s_guardar(10, f_arr_lista("5$chb_valor$0", "4", "5$chb_valor$1", Nothing))
        m_sit.Abrir(c_str_pagina & "?idot=1")
        f_str_elegir("1")
        Assert.Equal("4,6", f_str_marcadas())
    End Sub

    <Fact>
    Public Sub ElComentarioSeGuardaComoSeEscribio()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        For Each l_str() As String In {({"8", Nothing}), ({"10", "Ok"})}
            m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
            f_str_elegir("1")
            m_sit.f_str_marcar("Cambio de aceite", True, If(l_str(1) Is Nothing, Nothing, Sitio.f_dic(c_str_fila & "6$txt_valor", l_str(1))))
            m_sit.f_str_marcar("Cambio de aceite", False)
            m_sit.s_guardar(CInt(l_str(0)))
            Assert.Equal("'" & l_str(1) & "'", Sitio.f_str_sql("select quote(equipoAtributo) from equ_equipoAtributo where id_atributo = 6 and [id_documento.ot] = 1;"))
        Next
    End Sub

    <Fact>
    Public Sub ListaIncompletaOSinElegirNoSeGuarda()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        ' the mandatory pressure (row 7) left empty
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        Dim l_dic As Dictionary(Of String, String) = m_sit.f_dic_guardar(8, f_arr_lista("7$txt_valor", ""))
        m_sit.Enviar("lnk_guardar", l_dic)
        Assert.Null(m_sit.Redireccion)
        Assert.Contains("<li>Lista de chequeo</li>", m_sit.f_str_error())
        ' no list chosen: signing creates the report and tells to choose one; saving stores one report and goes on to the order
        f_str_elegir("0")
        m_sit.Enviar("lnk_firmar", l_dic)
        Assert.Contains("Seleccione una lista de chequeo.", m_sit.f_str_error())
        Dim l_int_reportes As Integer = CInt(Sitio.f_str_sql("select count(*) from ort_reporteTecnico;"))
        m_sit.s_guardar(10)
        Assert.Equal(l_int_reportes + 1, CInt(Sitio.f_str_sql("select count(*) from ort_reporteTecnico;")))
        m_sit.Abrir(c_str_pagina & "?idot=1")
        Assert.Contains("Prueba de arranque", f_str_control("drp_chequeo"))
    End Sub
End Class
