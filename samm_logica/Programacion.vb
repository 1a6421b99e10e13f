' Reglas de las programaciones de los técnicos.
Public NotInheritable Class Programacion

    ''' <summary>Tipo de las programaciones que deja un reporte técnico.</summary>
    Public Const c_int_tipoReporteTecnico As Integer = 6

    ''' <summary>
    ''' 1 cuando el técnico (a_int_id_usuario) ya tiene otra programación activa del tipo dado (de
    ''' cualquier tipo con p_bol_todosLosTipos) que se cruza con desde_fh .. desde_fh + duracion horas; 0 si no.
    ''' </summary>
    Public Shared Function f_int_validarHorario(p_obj_programacion As ort_programacion, p_int_id_tipoProgramacion As Integer, p_str_eid As String, p_bol_todosLosTipos As Boolean) As Integer
        Dim l_dat_desde As Date = p_obj_programacion.a_dat_desde_fh
        Dim l_dtt As DataTable = f_dtt_consultar(
            "select top 1 id from [ort_programacion] where active = 1 and id <> @id and id_usuario = @usuario " &
            "and (@todos = 1 or id_tipoProgramacion = @tipo) and (@eid = '' or eid = @eid) and desde_fh < @hasta and hasta_fh > @desde",
            "@id", p_obj_programacion.a_int_id, "@usuario", p_obj_programacion.a_int_id_usuario, "@todos", If(p_bol_todosLosTipos, 1, 0),
            "@tipo", p_int_id_tipoProgramacion, "@eid", If(p_str_eid, ""), "@desde", l_dat_desde,
            "@hasta", l_dat_desde.AddHours(p_obj_programacion.a_dbl_duracion))
        Return If(l_dtt.Rows.Count > 0, 1, 0)
    End Function

End Class
