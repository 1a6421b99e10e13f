' Pruebas de la encuesta, las tareas y los catálogos sugeridos del reporte de servicio de la orden 1.
<Collection("sitio")>
Public Class EncuestaSugeridosPruebas
    ''' <summary>
    ''' Every test here works on the service report of work order 1.
    ''' </summary>
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx?idot=1"
    ''' <summary>
    ''' The "sitio" collection fixture injects this object, and the tests of the collection share
    ''' it. Session and database state carry over from one test to the next unless NuevaSesion or
    ''' NuevaBaseSitio resets them.
    ''' </summary>
    Private ReadOnly m_sit As Sitio

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    ''' <summary>
    ''' This test does not rebuild the base. It depends on the answers stored for survey 1000 in the
    ''' seed data being left unchanged.
    ''' </summary>
    <Fact>
    Public Sub EncuestaMuestraPreguntasYRespuestasGuardadas()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        Assert.Matches("(?s)>Satisfacción del cliente<.*>Seguridad en sitio<", m_sit.f_str_bloque("select", "drp_evaluacion"))
        ' Choosing survey 1000 posts back and renders that survey's questions in dtlDatos.
        m_sit.Enviar("drp_evaluacion", Sitio.f_dic("drp_evaluacion", "1000"))
        Dim l_str As String = m_sit.f_str_bloque("table", "dtlDatos")
        Assert.Matches("(?s)>1\. ¿Señalizó el área\?<.*>2\. ¿Usó el equipo de protección\?<", l_str)
        Assert.DoesNotContain("Firmó", l_str)
        Assert.DoesNotContain("En parte", l_str)
        ' Exactly one radio button is checked: option 1001, the stored answer.
        Assert.Equal(1, Regex.Matches(l_str, "checked=").Count)
        Assert.Matches("value=""1001"" checked=""checked""", l_str)
        ' The respondent name and the observations are reloaded from the stored evaluation of that
        ' survey.
        Assert.Matches("value=""Jorge Ruiz""[^>]*id=""txt_encuestado""", m_sit.Pagina)
        Assert.Contains("Faltan guantes", m_sit.f_str_bloque("textarea", "tbox_observaciones"))
    End Sub

    <Fact>
    Public Sub EncuestaSeGuardaYSeActualiza()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        m_sit.Enviar("drp_evaluacion", Sitio.f_dic("drp_evaluacion", "1"))
        ' The name/value pairs set the respondent, one option for each question row (ctl00 is the
        ' first row, ctl01 the second) and the observations.
        m_sit.s_guardar(8, "txt_encuestado", "Pedro Díaz", "dtlDatos$ctl00$rblOpciones", "1", "dtlDatos$ctl01$rblOpciones", "4", "tbox_observaciones", "Todo bien")
        m_sit.Abrir(c_str_pagina)
        m_sit.Enviar("drp_evaluacion", Sitio.f_dic("drp_evaluacion", "1"))
        ' After the page is reopened, options 1 and 4 come back checked, so the answers were
        ' stored.
        Assert.Matches("(?s)value=""1"" checked.*value=""4"" checked", m_sit.f_str_bloque("table", "dtlDatos"))
        Assert.Contains("Todo bien", m_sit.f_str_bloque("textarea", "tbox_observaciones"))
        ' This second save changes only the answer to question 2, from 4 to 5.
        m_sit.s_guardar(10, "txt_encuestado", "Rosa Vega", "dtlDatos$ctl01$rblOpciones", "5", "tbox_observaciones", "Puntual")
        ' A single value means the evaluation row was updated and no second row was added.
        Assert.Equal("Rosa Vega|Puntual", Sitio.f_str_sql("select personaEncuestada || '|' || observaciones from doc_documento_evaluacion where id_documento = 1 and id_evaluacion = 1"))
        ' "2:1,5" reads as follows. Two answers exist, question 1 keeps option 1, and question 2
        ' now holds 5 instead of 4, so nothing was duplicated.
        Assert.Equal("2:1,5", Sitio.f_str_sql("select count(*) || ':' || group_concat(id_opcionRespuesta) from (select * from doc_documento_opcionRespuesta where id_pregunta in (1, 2) order by id_pregunta)"))
    End Sub

    <Fact>
    Public Sub TareasGuardanSuAvance()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        ' The two tasks start at progress values 0 and 50.
        Assert.Matches("(?s)Limpiar filtros.*value=""0"".*Ajustar correas.*value=""50""", m_sit.f_str_bloque("table", "grd_tareas"))
        ' Posting an empty value for the second task stores 0, as the assertions after reopening
        ' show.
        m_sit.s_guardar(8, "grd_tareas$ctl01$txt_tarea", "30", "grd_tareas$ctl02$txt_tarea", "")
        m_sit.Abrir(c_str_pagina)
        Assert.Matches("(?s)Limpiar filtros.*value=""30"".*Ajustar correas.*value=""0""", m_sit.f_str_bloque("table", "grd_tareas"))
    End Sub

    <Fact>
    Public Sub SugeridosSeEligenQuitanYGuardan()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        ' The document list offers quotation, requisition and purchase order, but not work order.
        Assert.Matches("(?s)>Cotización<.*>Requisición<.*>Orden de compra<", m_sit.f_str_bloque("select", "drp_documento"))
        Assert.DoesNotContain("Orden de trabajo", m_sit.f_str_bloque("select", "drp_documento"))
        m_sit.Enviar("drp_tipoCatalogo", Sitio.f_dic("drp_tipoCatalogo", "1"))
        Assert.Matches("(?s)>Filtro de aire<.*>Filtro de aceite<", m_sit.f_str_bloque("table", "cbl_catalogos"))
        ' The label shows how many catalog items belong to type 1: two here.
        Assert.Contains(": 2<", m_sit.f_str_bloque("span", "lbl_cantidadCatalogo"))
        ' Checking an item before a document type is chosen fails with a message, and the item
        ' stays unchecked.
        m_sit.Enviar("cbl_catalogos_0", Sitio.f_dic("cbl_catalogos$0", "30"))
        Assert.Contains("Seleccione un tipo de documento.", m_sit.f_str_bloque("ul", "msg_errorSug"))
        Assert.DoesNotContain("checked", m_sit.f_str_bloque("table", "cbl_catalogos"))
        ' The reverse case: the document is chosen, but the catalog type is reset to its
        ' placeholder, so the item is refused again.
        m_sit.Enviar("cbl_catalogos_0", Sitio.f_dic("drp_documento", "2", "drp_tipoCatalogo", "-- Seleccione --", "cbl_catalogos$0", "30"))
        Assert.Contains("Seleccione un tipo de catálogo.", m_sit.f_str_bloque("ul", "msg_errorSug"))
        m_sit.Enviar("drp_tipoCatalogo", Sitio.f_dic("drp_tipoCatalogo", "1"))
        m_sit.Enviar("cbl_catalogos_0", Sitio.f_dic("cbl_catalogos$0", "30"))
        m_sit.Enviar("cbl_catalogos_1", Sitio.f_dic("cbl_catalogos$1", "31"))
        ' Both checked items become suggested rows under the chosen document, each with a default
        ' quantity of 1.
        Assert.Matches("(?s)COTIZACION</td><td>Filtro de aire<.*value=""1"".*COTIZACION</td><td>Filtro de aceite<", m_sit.f_str_bloque("table", "grd_catalogosSug"))
        ' ctl02 is the first data row of the grid, so this removes Filtro de aire.
        m_sit.Enviar("grd_catalogosSug$ctl02$lnk_eliminarSugerido")
        Assert.DoesNotContain("Filtro de aire", m_sit.f_str_bloque("table", "grd_catalogosSug"))
        ' Más catálogos que registrosEnCheckList: se buscan (hCatalogo).
        m_sit.Enviar("drp_tipoCatalogo", Sitio.f_dic("drp_documento", "3", "drp_tipoCatalogo", "2"))
        Assert.Equal("", m_sit.f_str_bloque("table", "cbl_catalogos", False))
        Assert.Contains(": 51<", m_sit.f_str_bloque("span", "lbl_cantidadCatalogo"))
        Assert.Matches("autocompletarControl\('txt_listaCatalogos','\[\{""id"":1000,.*'hCatalogo'", m_sit.Pagina)
        ' The same item is posted twice. The following assertion counts a single row, so a
        ' duplicate suggestion is ignored.
        m_sit.Enviar("hCatalogo", Sitio.f_dic("hCatalogo", "1005|cat_catalogo|Llave 6 - HER-1005"))
        m_sit.Enviar("hCatalogo", Sitio.f_dic("hCatalogo", "1005|cat_catalogo|Llave 6 - HER-1005"))
        Assert.Equal(1, Regex.Matches(m_sit.f_str_bloque("table", "grd_catalogosSug"), "REQUISICION</td><td>Llave 6 - HER-1005<").Count)
        ' The grid now holds Filtro de aceite in ctl02 and the autocomplete item in ctl03. The
        ' saved rows are therefore type 2 / item 31 with quantity 1 and type 3 / item 1005 with
        ' quantity 4.
        m_sit.s_guardar(8, "grd_catalogosSug$ctl03$txt_cantidad", "4")
        Assert.Equal("2|31|1.0" & vbLf & "3|1005|4.0", Sitio.f_str_sql("select p.id_tipoDocumento, p.id_catalogo, p.cantidad from doc_pendienteDocumento p join ort_reporteTecnico r on r.id = p.id_reporteTecnico where p.id_documento = 1 order by p.id"))
        ' a type listed at another position than its id
        Sitio.f_str_sql("update cat_tipoCatalogo set active = 0 where id = 1;")
        ' Reopening reloads the type list without type 1. The count of 51 and the autocomplete for
        ' type 2 still appear, so the type is looked up by its value and not by its position in
        ' the list.
        m_sit.Abrir(c_str_pagina)
        m_sit.Enviar("drp_tipoCatalogo", Sitio.f_dic("drp_tipoCatalogo", "2"))
        Assert.Contains(": 51<", m_sit.f_str_bloque("span", "lbl_cantidadCatalogo"))
        Assert.Matches("autocompletarControl\('txt_listaCatalogos','\[\{""id"":1000,", m_sit.Pagina)
    End Sub
End Class
