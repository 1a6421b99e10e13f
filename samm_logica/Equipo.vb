' Equipos: horómetro, variables, listas de chequeo, componentes y movimientos.
Public NotInheritable Class Equipo

    ''' <summary>True cuando el modelo (cat_catalogo.equipo) maneja horómetro. Con p_bol_esCatalogo False, p_int_id es un equipo.</summary>
    Public Shared Function f_bol_manejaHorometro(p_int_id As Integer, Optional p_bol_esCatalogo As Boolean = True) As Boolean
        Dim l_int_id_catalogo As Integer = If(p_bol_esCatalogo, p_int_id, New equ_equipo(p_int_id, -1).a_int_id_catalogo_equipo)
        Dim l_dtt As DataTable = f_dtt_consultar("select manejaHorometro from [cat_catalogo.equipo] where id = @id", "@id", l_int_id_catalogo)
        Return l_dtt.Rows.Count > 0 AndAlso CBool(l_dtt.Rows(0)("manejaHorometro"))
    End Function

    ''' <summary>
    ''' "" cuando la lectura es un número no menor que la última lectura del equipo hasta p_dat_fecha
    ''' (equ_trazabilidad, o el horómetro actual del equipo si no hay); si no, el mensaje.
    ''' </summary>
    Public Shared Function f_str_horometroValido(p_str_lectura As String, p_int_id_equipo As Integer, p_dat_fecha As Date) As String
        Dim l_dbl_lectura As Double
        If Not Double.TryParse(p_str_lectura, l_dbl_lectura) Then Return "El horómetro """ & p_str_lectura & """ no es un número."
        Dim l_dtt As DataTable = f_dtt_consultar("select top 1 horometro, fecha_ff from [equ_trazabilidad] where active = 1 and id_equipo = @equipo " &
                                                 "and horometro is not null and fecha_ff <= @fecha order by fecha_ff desc, id desc",
                                                 "@equipo", p_int_id_equipo, "@fecha", p_dat_fecha)
        Dim l_dbl_ultima As Double, l_dat_ultima As Date
        If l_dtt.Rows.Count > 0 Then
            l_dbl_ultima = CDbl(l_dtt.Rows(0)("horometro"))
            l_dat_ultima = CDate(l_dtt.Rows(0)("fecha_ff"))
        Else
            Dim l_obj_equipo As New equ_equipo(p_int_id_equipo, -1)
            If l_obj_equipo.a_dat_ultimaLectura_fh > p_dat_fecha Then Return ""
            l_dbl_ultima = l_obj_equipo.a_dbl_horometroActual
            l_dat_ultima = l_obj_equipo.a_dat_ultimaLectura_fh
        End If
        If l_dbl_lectura < l_dbl_ultima Then
            Return "El horómetro " & l_dbl_lectura & " es menor que la última lectura (" & l_dbl_ultima & " del " & l_dat_ultima.ToString("dd/MM/yyyy HH:mm") & ")."
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Registra la lectura del horómetro y el estado del equipo: una fila de equ_trazabilidad del tipo
    ''' dado y la actualización del equipo (horometroActual, ultimaLectura_fh, id_estadoEquipo).
    ''' </summary>
    Public Shared Function f_str_actualizarHorometro(p_int_id_equipo As Integer, p_int_id_reporteTecnico As Integer, p_dbl_horometro As Double, p_dat_fecha As Date,
                                                     p_int_usuario As Integer, p_enu_tipoTraza As enu_tipoTraza, p_str_observacion As String,
                                                     p_int_id_documento As Integer, p_int_id_tercero As Integer, p_int_id_estadoEquipo As Integer) As String
        Dim l_obj_equipo As New equ_equipo(p_int_id_equipo, p_int_usuario)
        Dim l_obj_trazabilidad As New equ_trazabilidad(p_int_usuario)
        With l_obj_trazabilidad
            .a_int_id_equipo = p_int_id_equipo
            .a_int_id_reporteTecnico = p_int_id_reporteTecnico
            .a_dbl_horometro = p_dbl_horometro
            .a_dat_fecha_ff = p_dat_fecha
            .a_int_id_tipoTrazabilidad = p_enu_tipoTraza
            .a_str_observacion = p_str_observacion
            .a_int_id_documento = p_int_id_documento
            .a_int_id_tercero = If(p_int_id_tercero > 0, p_int_id_tercero, l_obj_equipo.a_int_id_tercero)
            .a_int_id_sucursal = l_obj_equipo.a_int_id_sucursal
            .a_int_id_estadoEquipo = p_int_id_estadoEquipo
        End With
        l_obj_equipo.a_dbl_horometroActual = p_dbl_horometro
        l_obj_equipo.a_dat_ultimaLectura_fh = p_dat_fecha
        l_obj_equipo.a_int_id_estadoEquipo = p_int_id_estadoEquipo
        Return f_str_regMovimiento(l_obj_trazabilidad, l_obj_equipo, "", f_str_eidEquipo(p_int_id_equipo))
    End Function

    ''' <summary>Inserta el movimiento (trazabilidad) y guarda el equipo con él, en una transacción. "" o el error.</summary>
    Public Shared Function f_str_regMovimiento(p_obj_trazabilidad As equ_trazabilidad, p_obj_equipo As equ_equipo, p_str_licencia As String, p_str_eid As String) As String
        Using l_cnn As DbConnection = registro.f_cnn_conexion()
            Dim l_trn As DbTransaction = l_cnn.BeginTransaction()
            Dim l_str_resultado As String = p_obj_trazabilidad.f_strInsertar(p_str_licencia, p_str_eid, l_trn)
            If l_str_resultado = "" Then l_str_resultado = p_obj_equipo.f_strActualizar(l_trn)
            If l_str_resultado = "" Then l_trn.Commit() Else l_trn.Rollback()
            Return l_str_resultado
        End Using
    End Function

    Private Shared Function f_str_eidEquipo(p_int_id_equipo As Integer) As String
        Dim l_dtt As DataTable = f_dtt_consultar("select eid from [equ_equipo] where id = @id", "@id", p_int_id_equipo)
        If l_dtt.Rows.Count = 0 OrElse IsDBNull(l_dtt.Rows(0)("eid")) Then Return ""
        Return CStr(l_dtt.Rows(0)("eid"))
    End Function

    ''' <summary>
    ''' Las variables (cat_atributo.esVariable) que tiene el equipo en equ_equipoAtributo, con su último
    ''' valor (ultimovalor, fecha_ff) y sus límites, agrupadas por sección: antes de las de cada sección
    ''' va una fila de sección con id_atributo vacío y el nombre de la sección en cat_atributo_atributo.
    ''' p_int_id_seccionAtributo / p_int_id_atributo limitan a una sección / un atributo (0: todos).
    ''' </summary>
    Public Shared Function f_dtt_variablesAgrupadas(p_int_id_equipo As Integer, p_str_eid As String, p_int_usuario As Integer,
                                                    p_int_id_seccionAtributo As Integer, p_int_id_atributo As Integer) As DataTable
        Return f_dtt_consultar(
            "with variables as (select a.id, a.atributo, a.valormaximo, a.valorminimo, a.orden, ifnull(a.id_seccionAtributo, 0) as id_seccion " &
            "  from [cat_atributo] a where a.active = 1 and a.esVariable = 1 and (@eid = '' or a.eid = @eid) " &
            "  and (@seccion = 0 or a.id_seccionAtributo = @seccion) and (@atributo = 0 or a.id = @atributo) " &
            "  and exists (select 1 from [equ_equipoAtributo] e where e.active = 1 and e.id_equipo = @equipo and e.id_atributo = a.id)), " &
            "ultimos as (select v.*, (select e.id from [equ_equipoAtributo] e where e.active = 1 and e.id_equipo = @equipo and e.id_atributo = v.id " &
            "  order by e.fecha_ff desc, e.id desc limit 1) as id_ultimo from variables v) " &
            "select u.id as id_atributo, u.atributo as cat_atributo_atributo, ifnull(u.valormaximo, 0) as valormaximo, ifnull(u.valorminimo, 0) as valorminimo, " &
            "  e.fecha_ff, ifnull(e.equipoAtributo, '') as ultimovalor, u.id_seccion as id_seccionAtributo, ifnull(s.orden, 0) as orden_seccion, 1 as tipo_fila, ifnull(u.orden, 0) as orden " &
            "from ultimos u left join [equ_equipoAtributo] e on e.id = u.id_ultimo left join [cat_seccionAtributo] s on s.id = u.id_seccion " &
            "union all " &
            "select null, ifnull(s.seccionAtributo, ''), null, null, null, null, v.id_seccion, ifnull(s.orden, 0), 0, 0 " &
            "from (select distinct id_seccion from variables) v left join [cat_seccionAtributo] s on s.id = v.id_seccion " &
            "order by orden_seccion, id_seccionAtributo, tipo_fila, orden, id_atributo",
            "@equipo", p_int_id_equipo, "@eid", If(p_str_eid, ""), "@seccion", p_int_id_seccionAtributo, "@atributo", p_int_id_atributo)
    End Function

    ''' <summary>
    ''' Los atributos de la lista de chequeo con lo guardado para el equipo en la OT (equ_equipoAtributo
    ''' con esa lista): id (0 si nada), id_atributo, cat_atributo_atributo, cat_atributo_id_seccionAtributo,
    ''' cat_atributo_id_tipoAtributo, valor (texto guardado, en listas el detalle; en casillas
    ''' los ids de las opciones unidos con "|"), valordefecto, pruebaCheckList_atributo, obligatorio, id_opcionatributo.
    ''' </summary>
    Public Shared Function f_dtt_variablesChecklist(p_int_id_equipo As Integer, p_int_id_ot As Integer, p_str_eid As String, p_int_id_lista As Integer) As DataTable
        Return f_dtt_consultar(
            "with guardado as (select * from [equ_equipoAtributo] where active = 1 and id_equipo = @equipo and [id_documento.ot] = @ot and id_pruebaCheckList = @lista) " &
            "select ifnull((select min(g.id) from guardado g where g.id_atributo = t.id_atributo), 0) as id, t.id_atributo, t.cat_atributo_atributo, " &
            "  t.cat_atributo_id_seccionAtributo, t.cat_atributo_id_tipoAtributo, " &
            "  case when t.cat_atributo_id_tipoAtributo = 5 then ifnull((select group_concat(g.id_opcionAtributo, '|') from guardado g where g.id_atributo = t.id_atributo), '') " &
            "       else ifnull((select g.equipoAtributo from guardado g where g.id_atributo = t.id_atributo order by g.id desc limit 1), '') end as valor, " &
            "  ifnull(t.cat_atributo_valorDefecto, '') as valordefecto, ifnull(t.pruebaCheckList_atributo, '') as pruebaCheckList_atributo, t.obligatorio, " &
            "  ifnull((select g.id_opcionAtributo from guardado g where g.id_atributo = t.id_atributo order by g.id limit 1), 0) as id_opcionatributo " &
            "from [view_cat_pruebaCheckList_atributo] t where t.active = 1 and t.id_pruebaCheckList = @lista and (@eid = '' or t.eid = @eid) " &
            "order by t.cat_seccionAtributo_orden, t.orden, t.id",
            "@equipo", p_int_id_equipo, "@ot", p_int_id_ot, "@lista", p_int_id_lista, "@eid", If(p_str_eid, ""))
    End Function

    ''' <summary>
    ''' El equipo y sus componentes a cualquier profundidad (con p_int_id_equipo 0, todos los equipos
    ''' principales y los suyos): las columnas p_str_campos de view_equ_equipo más "nivel", que vale
    ''' p_int_nivel en la raíz y uno más por cada nivel hacia abajo.
    ''' </summary>
    Public Shared Function f_dtt_componentesEquipos(p_int_id_equipo As Integer, p_int_nivel As Integer, p_str_campos As String) As DataTable
        Return f_dtt_consultar(
            "with arbol(id_arbol, nivel, ruta) as (select id, @nivel, printf('%010d', id) from [equ_equipo] " &
            "  where active = 1 and ((@equipo = 0 and id_equipo = 0) or id = @equipo) " &
            "  union all select e.id, a.nivel + 1, a.ruta || printf('%010d', e.id) from [equ_equipo] e join arbol a on e.id_equipo = a.id_arbol where e.active = 1) " &
            "select " & If(String.IsNullOrEmpty(p_str_campos), "*", p_str_campos) & ", nivel from [view_equ_equipo] join arbol on id = id_arbol order by ruta",
            "@equipo", p_int_id_equipo, "@nivel", p_int_nivel)
    End Function

End Class
