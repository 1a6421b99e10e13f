' Pruebas de la capa de datos (capadatos.samm_datos) y del sustituto de SQL Server sobre una base nueva.

Public Class DatosPruebas
    Implements IClassFixture(Of BaseLogicaPruebas)

    ''' <summary>
    ''' Rows are inserted straight into the database, then read back through
    ''' equ_analisisFalla.f_dttequ_analisisFallas. Its fourth argument is the company code (eid).
    ''' Equipment 901 has three analysis rows for T9 and one for T8.
    ''' </summary>
    <Fact>
    Public Sub Consulta_filtra_por_empresa_y_admite_group_by_tras_cerrar_el_filtro()
        ' The seed data holds two failures for T9: 9001 Fuga and 9002 Ruido. It also holds four
        ' analysis rows on equipment 901, three with eid T9 and one with T8.
        Sitio.f_dtt_consultar("insert into equ_falla (id, eid, falla) values (9001, 'T9', 'Fuga'), (9002, 'T9', 'Ruido');" &
                              "insert into [equ_analisisFalla] (eid, [id_catalogo.equipo], id_falla, id_falla_causa) values " &
                              "('T9', 901, 9002, 9001), ('T9', 901, 9002, 0), ('T9', 901, 9001, 0), ('T8', 901, 9001, 0)")

        ' La forma de s_cargarFalla: el filtro cierra su paréntesis para agregar un GROUP BY.
        Dim l_dtt As DataTable = equ_analisisFalla.f_dttequ_analisisFallas("[id_catalogo.equipo] = 901) group by (id_falla", "id_falla", "id_falla, max(equ_falla_falla) falla", "T9")
        ' Grouping by id_falla folds the three T9 rows into two groups, 9001 and 9002. Ordering by
        ' id_falla puts Fuga (9001) first and Ruido (9002) second.
        Assert.Equal(2, l_dtt.Rows.Count)
        Assert.Equal("Fuga", l_dtt.Rows(0)("falla"))
        Assert.Equal("Ruido", l_dtt.Rows(1)("falla"))

        ' With the company and no GROUP BY, the three T9 rows come back. The next call passes only
        ' the filter, gets all four rows with the T8 one included, and so does not restrict by
        ' company.
        Assert.Equal(3, equ_analisisFalla.f_dttequ_analisisFallas("[id_catalogo.equipo] = 901", "", "", "T9").Rows.Count)
        Assert.Equal(4, equ_analisisFalla.f_dttequ_analisisFallas("[id_catalogo.equipo] = 901").Rows.Count)
    End Sub

    <Fact>
    Public Sub Registro_inserta_actualiza_y_un_id_sin_fila_queda_vacio()
        ' Asking for an id that has no row leaves a_int_id at 0 instead of raising an error.
        Assert.Equal(0, New doc_tarea(987654, -1).a_int_id)

        Dim l_obj_tarea As New doc_tarea(1)
        l_obj_tarea.a_int_porcentajeAvance = 30
        ' f_strInsertar returns an empty string on success and fills a_int_id with the new key.
        Assert.Equal("", l_obj_tarea.f_strInsertar("", "T9"))
        Assert.True(l_obj_tarea.a_int_id > 0)

        l_obj_tarea.a_int_porcentajeAvance = 80
        Assert.Equal("", l_obj_tarea.f_strActualizar(Nothing))
        ' Reading the row again with (id, -1) shows that the update stored 80.
        Dim l_obj_leida As New doc_tarea(l_obj_tarea.a_int_id, -1)
        Assert.Equal(80, l_obj_leida.a_int_porcentajeAvance)
        Assert.Equal(1, doc_tarea.f_dttdoc_tareas("id=" & l_obj_tarea.a_int_id, "", "", "T9").Rows.Count)
    End Sub

    <Fact>
    Public Sub Registro_devuelve_el_error_como_texto()
        ' This SQLite trigger aborts any update that sets a negative porcentajeAvance. Because of
        ' "if not exists", running it again on a base that already has the trigger does not fail.
        Sitio.f_dtt_consultar("create trigger if not exists tr_prueba before update on doc_tarea when new.porcentajeAvance < 0 " &
                              "begin select raise(abort, 'avance negativo'); end")
        Dim l_obj_tarea As New doc_tarea(1)
        Assert.Equal("", l_obj_tarea.f_strInsertar("", "T9"))

        l_obj_tarea.a_int_porcentajeAvance = -5
        ' The failed update comes back as the database message in the returned text, not as an
        ' exception. The next line shows that the stored row kept its value of 0.
        Assert.Contains("avance negativo", l_obj_tarea.f_strActualizar(Nothing))
        Assert.Equal(0, New doc_tarea(l_obj_tarea.a_int_id, -1).a_int_porcentajeAvance)
    End Sub
End Class
