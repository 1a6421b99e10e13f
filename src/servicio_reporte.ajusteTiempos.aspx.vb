' Recomputes the start time, end time and duration of each activity on a service report so that
' the activities chain one after another from the report's typed start time, then binds the times
' grid again. The activities are the rows of a_dtt_actividades, which grd_tiempos displays; values
' edited in the grid are read back, written into the table, and the table is rebound. The flag
' t_bol_primercambio is read here and set True once a grid edit is applied, and it decides whether
' times are split evenly or kept as adjusted. Durations are hours, as their use with AddHours
' shows, and times are stored as zero-padded HH:mm text.
Imports System.Linq
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports samm_logica
Imports System.Web.Services

Partial Public Class interfaces_servicio_reporte
    Inherits FormularioASPX

    ''' <summary>
    ''' The estado argument picks the path: "eliminar" redistributes or closes gaps after a row is
    ''' removed, and "actualizar" (the default) or any other value handles a new row or applies a
    ''' grid edit. The table and the grid are both updated. Every path that changes times ends with
    ''' the grid bound to a_dtt_actividades.
    ''' </summary>
    Private Sub s_ajustarTiempos(Optional ByVal estado As String = "actualizar")
        Dim t_str_inicioReporte As String
        Dim t_str_finReporte As String

        Dim t_Date_inicioActividad As DateTime
        Dim t_date_finActividad As DateTime

        Dim i As Integer = 0
        Dim t_dbl_duracionTotal As Double = 0

        Dim validardiferenciaTextos As Boolean
        Dim resta As Double = 0.0
        Dim repart As Double = 0.0
        ' Only the first edit found in this call is taken from the grid's text boxes. After that,
        ' rows whose stored values differ from their boxes keep the stored values and are only
        ' placed again from the cursor.
        Dim validarPrimercambio As Boolean = False
        Dim validarprimercambioGrillaactividades As Boolean = False
        Dim resta_desplazamiento As Double = 0.0


        ' Clearing the message first means the label shows only what this call reports. At the end
        ' it may be shown empty when no check failed.
        lbl_tiemposMsg.InnerHtml = ""

        'Se valida que las fechas y horas del reporte estén bien en los campos de fecha y hora
        If (Not String.IsNullOrEmpty(txt_fin.Text) AndAlso Not String.IsNullOrEmpty(txt_horaFin.Text) AndAlso Not String.IsNullOrEmpty(txt_inicio.Text) AndAlso Not String.IsNullOrEmpty(txt_horaInicio.Text)) Then
            'Se calcula la duración digitada en la generalidad
            t_dbl_duracionTotal = f_dbl_duracionDigitada()
        Else
            'Si no, muestra un mensaje indicando que falta ajustar las horas o fechas para calcularlo y aborta la opreación
            lbl_tiemposMsg.Visible = True
            ' If any of the two dates or two times is blank, there is no total to share out, so
            ' nothing in the table or grid is touched.
            lbl_tiemposMsg.InnerHtml = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "duracionNoCalculada")
            Exit Sub
        End If

        'Se optiene la hora de inicio digitada en la generalidad del reporte. Esta será la referencia para el calculo de tiempo actividades
        Dim t_hora_reporte As DateTime = txt_horaInicio.Text
        ' These DateTime values come from implicit conversion of the typed time text, so they
        ' carry the current date and only their hour and minute are used. t_hora_reporte, declared
        ' just above, is the running cursor: each activity starts where it points, and it then
        ' moves to that activity's end.
        Dim t_date_finActividadAntes As DateTime = txt_horaInicio.Text
        Dim desplazamiento As Double = 0.0


        ' When the grid has fewer rows than the table (a row was just added), the grid is rebound
        ' so the loops below find a grid row for every table row.
        If estado.Equals("actualizar") Then

            If a_dtt_actividades.Rows.Count > 1 Then


                resta = t_dbl_duracionTotal / (a_dtt_actividades.Rows.Count - 1)
            Else
                resta = t_dbl_duracionTotal / (a_dtt_actividades.Rows.Count)
            End If

            If grd_tiempos.Rows.Count < a_dtt_actividades.Rows.Count Then
                ' DataTable column lookup ignores case when the name is unique, so the lower-case
                ' "hora_inicio" and "hora_fin" used below reach these columns. Only row 0 is
                ' blanked here, with its duration set to 0.
                If Not a_dtt_actividades.Columns.Contains("Hora_inicio") Then
                    a_dtt_actividades.Columns.Add("Hora_inicio")
                    a_dtt_actividades.Columns.Add("Hora_fin")
                    a_dtt_actividades.Rows(0).Item("Hora_inicio") = ""
                    a_dtt_actividades.Rows(0).Item("Hora_fin") = ""
                    a_dtt_actividades.Rows(0).Item("Duracion") = 0
                End If
                grd_tiempos.DataSource = a_dtt_actividades
                grd_tiempos.DataBind()
            End If
        Else
            resta = t_dbl_duracionTotal / (a_dtt_actividades.Rows.Count + 1)
        End If
        ' This is the even share used by the redistribution loops. For example, a total of 3 hours
        ' over 4 rows gives 0.75 each, so a report starting 08:00 yields 08:00–08:45, 08:45–09:30,
        ' 09:30–10:15 and 10:15–11:00.
        repart = t_dbl_duracionTotal / a_dtt_actividades.Rows.Count


        ' After a removal, if no edit was ever applied, the total is simply shared again evenly
        ' over the remaining rows, starting from the report's start time.
        If estado = "eliminar" And t_bol_primercambio = False Then
            t_hora_reporte = txt_horaInicio.Text


            For Each fila As DataRow In a_dtt_actividades.Rows
                fila("duracion") = repart

                t_date_finActividadAntes = t_hora_reporte.AddHours(repart)
                fila("hora_fin") = String.Format("{0:00}", t_date_finActividadAntes.Hour) + ":" + String.Format("{0:00}", t_date_finActividadAntes.Minute)
                fila("hora_inicio") = String.Format("{0:00}", t_hora_reporte.Hour) + ":" + String.Format("{0:00}", t_hora_reporte.Minute)
                t_hora_reporte = t_date_finActividadAntes
            Next
            grd_tiempos.DataSource = a_dtt_actividades
            grd_tiempos.DataBind()
        ElseIf estado = "eliminar" And t_bol_primercambio = True Then
            ' After a removal with earlier edits, the rows are closed up instead of redistributed.
            ' For example, with a report from 08:00 to 12:00 and rows A 08:00–09:00 and C
            ' 10:00–11:00 left, A is stretched to C's start (10:00, 2 h). C then starts at 10:00
            ' and, being last, runs to the report end 12:00 (2 h).
            t_hora_reporte = txt_horaInicio.Text


            For Each fila As DataRow In a_dtt_actividades.Rows
                If i > 0 Then
                    t_hora_reporte = a_dtt_actividades.Rows(i - 1)("hora_fin") 'la hora inicio de la fila anterior es igual a la hora inicio actual
                End If


                ' A row that is not last ends where the next row currently starts. The last row
                ' runs to the report end time, unless the end computed for the previous row
                ' already equals its stored hora_fin, in which case it keeps that end.
                If i < a_dtt_actividades.Rows.Count - 1 Then 'si la actividad no la última ajuste su duracion
                    t_date_finActividad = a_dtt_actividades.Rows(i + 1)("hora_inicio")

                ElseIf i = a_dtt_actividades.Rows.Count - 1 And t_date_finActividad <> a_dtt_actividades.Rows(i)("hora_fin") Then
                    'Si la actividad es la última asignela la hora de fin del reporte
                    t_date_finActividad = txt_horaFin.Text
                Else


                    t_date_finActividad = fila("hora_fin")
                End If


                fila("hora_inicio") = String.Format("{0:00}", (t_hora_reporte.Hour)) + ":" + String.Format("{0:00}", (t_hora_reporte.Minute))
                fila("duracion") = f_dbl_duracionactividadesDigitada(t_hora_reporte, t_date_finActividad)
                ' The end is rebuilt from start plus duration so that the stored hora_fin and the
                ' duration agree.
                t_date_finActividad = t_hora_reporte.AddHours(fila("duracion"))


                fila("hora_fin") = String.Format("{0:00}", (t_date_finActividad.Hour)) + ":" + String.Format("{0:00}", (t_date_finActividad.Minute))


                t_hora_reporte = t_date_finActividad


                i = i + 1
            Next
            grd_tiempos.DataSource = a_dtt_actividades
            grd_tiempos.DataBind()
        Else

            ' With no rows left, either inner branch just binds an empty grid and leaves the
            ' method.
            If a_dtt_actividades.Rows.Count - 1 < 0 Then
                ' In Visual Basic, And binds tighter than Or, so this reads as (actualizar and
                ' empty) or (eliminar and no edits).
                If estado = "actualizar" And a_dtt_actividades.Rows.Count - 1 < 0 Or estado = "eliminar" And t_bol_primercambio = False Then
                    t_hora_reporte = txt_horaInicio.Text

                    For Each fila As DataRow In a_dtt_actividades.Rows
                        fila("duracion") = repart

                        t_date_finActividadAntes = t_hora_reporte.AddHours(repart)
                        fila("hora_fin") = String.Format("{0:00}", t_date_finActividadAntes.Hour) + ":" + String.Format("{0:00}", t_date_finActividadAntes.Minute)
                        fila("hora_inicio") = String.Format("{0:00}", t_hora_reporte.Hour) + ":" + String.Format("{0:00}", t_hora_reporte.Minute)
                        t_hora_reporte = t_date_finActividadAntes
                    Next
                    grd_tiempos.DataSource = a_dtt_actividades
                    grd_tiempos.DataBind()


                    Exit Sub
                ElseIf estado = "actualizar" And a_dtt_actividades.Rows.Count - 1 < 0 Or estado = "eliminar" And t_bol_primercambio = True Then


                    t_hora_reporte = txt_horaInicio.Text
                    For Each fila As DataRow In a_dtt_actividades.Rows
                        If i > 0 Then
                            t_hora_reporte = a_dtt_actividades.Rows(i - 1)("hora_fin") 'la hora inicio de la fila anterior es igual a la hora inicio actual
                        End If


                        If i < a_dtt_actividades.Rows.Count - 1 Then
                            t_date_finActividad = a_dtt_actividades.Rows(i + 1)("hora_inicio")
                        ElseIf i = a_dtt_actividades.Rows.Count - 1 And t_date_finActividad <> a_dtt_actividades.Rows(i)("hora_fin") Then
                            t_date_finActividad = txt_horaFin.Text
                        Else


                            t_date_finActividad = fila("hora_fin")
                        End If


                        fila("hora_inicio") = String.Format("{0:00}", (t_hora_reporte.Hour)) + ":" + String.Format("{0:00}", (t_hora_reporte.Minute))
                        fila("duracion") = f_dbl_duracionactividadesDigitada(t_hora_reporte, t_date_finActividad)
                        t_date_finActividad = t_hora_reporte.AddHours(fila("duracion"))


                        fila("hora_fin") = String.Format("{0:00}", (t_date_finActividad.Hour)) + ":" + String.Format("{0:00}", (t_date_finActividad.Minute))


                        t_hora_reporte = t_date_finActividad


                        i = i + 1
                    Next
                    grd_tiempos.DataSource = a_dtt_actividades
                    grd_tiempos.DataBind()
                    Exit Sub
                End If
            End If

            ' An empty hora_fin on the last row means a row was just added. While no edit has been
            ' applied, the total is shared evenly over all rows, the new one included.
            If String.IsNullOrEmpty(a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("hora_fin").ToString) And t_bol_primercambio = False Then


                'tomarla en cuenta para la siguiente iteracion
                t_hora_reporte = txt_horaInicio.Text

                For Each fila As DataRow In a_dtt_actividades.Rows
                    fila("duracion") = repart

                    t_date_finActividadAntes = t_hora_reporte.AddHours(repart)
                    fila("hora_fin") = String.Format("{0:00}", t_date_finActividadAntes.Hour) + ":" + String.Format("{0:00}", t_date_finActividadAntes.Minute)
                    fila("hora_inicio") = String.Format("{0:00}", t_hora_reporte.Hour) + ":" + String.Format("{0:00}", t_hora_reporte.Minute)
                    t_hora_reporte = t_date_finActividadAntes
                Next
                grd_tiempos.DataSource = a_dtt_actividades
                grd_tiempos.DataBind()


                ' When the report's start and end dates differ, the three time and duration boxes
                ' on every grid row are disabled, so the even split cannot be edited there.
                If txt_inicio.Text <> txt_fin.Text Then
                    For Each fila As GridViewRow In grd_tiempos.Rows
                        Dim txt_tiempo As TextBox = CType(fila.FindControl("txt_horaFinActividad"), TextBox)
                        txt_tiempo.Enabled = False
                        txt_tiempo = CType(fila.FindControl("txt_horaInicioActividad"), TextBox)
                        txt_tiempo.Enabled = False
                        txt_tiempo = CType(fila.FindControl("txt_duracion"), TextBox)
                        txt_tiempo.Enabled = False


                    Next
                End If

                Exit Sub

            ElseIf String.IsNullOrEmpty(a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("hora_fin").ToString) And t_bol_primercambio = True Then

                'tomarla en cuenta para la siguiente iteracion
                a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("duracion") = 0
                t_date_finActividadAntes = t_hora_reporte.AddHours(0)

                ' After edits, a new row does not disturb the adjusted ones. A lone row spans the
                ' whole report, from its start to txt_horaFin. Otherwise the new last row gets
                ' zero length placed at the previous row's end.
                If a_dtt_actividades.Rows.Count - 2 < 0 Then
                    a_dtt_actividades.Rows(0)("hora_fin") = String.Format("{0:00}", System.DateTime.Parse(txt_horaFin.Text).Hour) + ":" + String.Format("{0:00}", System.DateTime.Parse(txt_horaFin.Text).Minute)

                    a_dtt_actividades.Rows(0)("hora_inicio") = String.Format("{0:00}", (t_hora_reporte.Hour)) + ":" + String.Format("{0:00}", (t_hora_reporte.Minute))

                    a_dtt_actividades.Rows(0)("duracion") = f_dbl_duracionactividadesDigitada(a_dtt_actividades.Rows(0)("hora_inicio"), a_dtt_actividades.Rows(0)("hora_fin"))


                    grd_tiempos.DataSource = a_dtt_actividades
                    grd_tiempos.DataBind()


                Else
                    a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("hora_fin") = a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 2)("hora_fin")
                    a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("hora_inicio") = a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 2)("hora_fin")


                    grd_tiempos.DataSource = a_dtt_actividades
                    grd_tiempos.DataBind()

                End If
                Exit Sub
            End If


            'seguimiento de cual grilla
            'permitir ajustar tiempo segun tiempo total del reporte
            For Each fila_grilla As GridViewRow In grd_tiempos.Rows
                ' Grid rows are matched to table rows by the activity text. Because i counts grid
                ' rows, it is also used as the table index of neighbours, so both must be in the
                ' same order. Every table row with the same activity text is handled against the
                ' same grid row.
                Dim lbl_actividad_1 As Label = fila_grilla.FindControl("lbl_actividad")


                For Each fila_actividad As DataRow In a_dtt_actividades.Rows

                    'traer la posicion de esa actividad y relacionarla con su duracion - encontraar su posicion y traer e ajustar los hermanos pre y post

                    If lbl_actividad_1.Text.Equals(fila_actividad("actividad")) Then

                        Dim txt_tiempo = CType(fila_grilla.FindControl("txt_duracion"), TextBox)
                        Dim l_dbl_duracion As Double

                        ' Rounding to 3 decimals keeps small floating-point differences from
                        ' display round-trips from counting as an edit. Empty or non-numeric text
                        ' is no edit: the row keeps its stored duration.
                        If Double.TryParse(txt_tiempo.Text, l_dbl_duracion) AndAlso Math.Round(fila_actividad("duracion"), 3) <> Math.Round(l_dbl_duracion, 3) Then

                            ' A negative duration stops the whole adjustment. Changes already made
                            ' to earlier rows in this loop stay in the table and are shown.
                            If l_dbl_duracion < 0 Then
                                lbl_tiemposMsg.InnerHtml = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "tiempoMensaje")
                                lbl_tiemposMsg.Visible = True
                                grd_tiempos.DataSource = a_dtt_actividades
                                grd_tiempos.DataBind()
                                Exit Sub
                            End If
                            If validarPrimercambio = False Then
                                fila_actividad("duracion") = txt_tiempo.Text
                            Else
                                fila_actividad("duracion") = fila_actividad("duracion")
                            End If


                            fila_actividad("hora_inicio") = String.Format("{0:00}", (t_hora_reporte.Hour)) + ":" + String.Format("{0:00}", (t_hora_reporte.Minute))


                            ' The edited row starts at the cursor and ends at cursor plus its
                            ' duration, and the cursor moves to that end.
                            t_date_finActividadAntes = t_hora_reporte.AddHours(fila_actividad("duracion"))
                            fila_actividad("hora_fin") = String.Format("{0:00}", (t_date_finActividadAntes.Hour)) + ":" + String.Format("{0:00}", (t_date_finActividadAntes.Minute))


                            t_hora_reporte = t_date_finActividadAntes



                            ' The next row absorbs the change and keeps its own end. For example,
                            ' with A 08:00–09:00 and B 09:00–11:00, typing 1.5 for A gives A
                            ' 08:00–09:30. B then starts at 09:30 and its duration is recomputed
                            ' to its unchanged 11:00 end, which gives 1.5 if
                            ' f_dbl_duracionactividadesDigitada returns the span in hours.
                            If i < Me.a_dtt_actividades.Rows.Count - 1 Then
                                a_dtt_actividades.Rows(i + 1)("hora_inicio") = String.Format("{0:00}", (t_hora_reporte.Hour)) + ":" + String.Format("{0:00}", (t_hora_reporte.Minute))
                                a_dtt_actividades.Rows(i + 1)("duracion") = f_dbl_duracionactividadesDigitada(a_dtt_actividades.Rows(i + 1)("hora_inicio"), a_dtt_actividades.Rows(i + 1)("hora_fin"))
                                a_dtt_actividades.Rows(i + 1)("hora_fin") = String.Format("{0:00}", t_hora_reporte.AddHours(a_dtt_actividades.Rows(i + 1)("duracion")).Hour) + ":" + String.Format("{0:00}", t_hora_reporte.AddHours(a_dtt_actividades.Rows(i + 1)("duracion")).Minute)



                            End If
                            ' Both flags are set. The local one limits grid edits to one per call,
                            ' and t_bol_primercambio makes later adds and removals keep adjusted
                            ' times instead of redistributing them.
                            validarPrimercambio = True
                            t_bol_primercambio = True


                            grd_tiempos.DataSource = a_dtt_actividades
                            grd_tiempos.DataBind()
                        Else





                            ' With no duration change, an edited end time is checked next, then an
                            ' edited start time.
                            txt_tiempo = CType(fila_grilla.FindControl("txt_horaFinActividad"), TextBox)
                            If fila_actividad("hora_fin") <> txt_tiempo.Text Then


                                ' These checks compare HH:mm text directly, which orders times
                                ' correctly only while both values are zero-padded 24-hour
                                ' strings. A rejected change still falls through and the row is
                                ' chained again with its stored end.
                                If i > 0 AndAlso a_dtt_actividades.Rows(i - 1)("hora_fin") > txt_tiempo.Text Then
                                    fila_actividad("hora_fin") = fila_actividad("hora_fin")
                                    lbl_tiemposMsg.Visible = True
                                    lbl_tiemposMsg.InnerHtml = "Este cambio es ilogico"
                                ElseIf i = 0 AndAlso CType(txt_tiempo.Text, DateTime) < t_hora_reporte Then
                                    fila_actividad("hora_fin") = fila_actividad("hora_fin")
                                    lbl_tiemposMsg.Visible = True
                                    lbl_tiemposMsg.InnerHtml = "Este cambio es ilogico"
                                Else
                                    If validarPrimercambio = False Then
                                        fila_actividad("hora_fin") = txt_tiempo.Text
                                    Else
                                        fila_actividad("hora_fin") = fila_actividad("hora_fin")
                                    End If


                                End If


                                ' The duration is recomputed from the row's stored start to its
                                ' new end. The cursor moves by that duration, and the next row is
                                ' shifted to start there while keeping its end.
                                fila_actividad("duracion") = f_dbl_duracionactividadesDigitada(fila_actividad("hora_inicio"), fila_actividad("hora_fin"))
                                t_date_finActividadAntes = t_hora_reporte.AddHours(fila_actividad("duracion"))
                                t_hora_reporte = t_date_finActividadAntes
                                If i < Me.a_dtt_actividades.Rows.Count - 1 Then
                                    a_dtt_actividades.Rows(i + 1)("hora_inicio") = String.Format("{0:00}", (t_hora_reporte.Hour)) + ":" + String.Format("{0:00}", (t_hora_reporte.Minute))
                                    a_dtt_actividades.Rows(i + 1)("duracion") = f_dbl_duracionactividadesDigitada(a_dtt_actividades.Rows(i + 1)("hora_inicio"), a_dtt_actividades.Rows(i + 1)("hora_fin"))
                                    a_dtt_actividades.Rows(i + 1)("hora_fin") = String.Format("{0:00}", t_hora_reporte.AddHours(a_dtt_actividades.Rows(i + 1)("duracion")).Hour) + ":" + String.Format("{0:00}", t_hora_reporte.AddHours(a_dtt_actividades.Rows(i + 1)("duracion")).Minute)
                                End If
                                validarPrimercambio = True
                                t_bol_primercambio = True
                                grd_tiempos.DataSource = a_dtt_actividades
                                grd_tiempos.DataBind()
                            Else


                                'COMPROBACION DE QUE CAMBIÓ LA HORA INICIO
                                txt_tiempo = CType(fila_grilla.FindControl("txt_horaInicioActividad"), TextBox)

                                ' A start-time edit is only considered past the first row, since
                                ' the first row's start follows the report start.
                                If fila_actividad("hora_inicio") <> txt_tiempo.Text And i > 0 Then

                                    If a_dtt_actividades.Rows(i - 1)("hora_inicio") > txt_tiempo.Text Then
                                        fila_actividad("hora_inicio") = fila_actividad("hora_inicio")
                                        lbl_tiemposMsg.Visible = True
                                        lbl_tiemposMsg.InnerHtml = "Este cambio es ilogico"
                                    Else
                                        If validarPrimercambio = False Then
                                            fila_actividad("hora_inicio") = txt_tiempo.Text
                                        Else
                                            fila_actividad("hora_inicio") = fila_actividad("hora_inicio")
                                        End If
                                    End If

                                    fila_actividad("duracion") = f_dbl_duracionactividadesDigitada(fila_actividad("hora_inicio"), fila_actividad("hora_fin"))


                                    ' A zero duration after the edit collapses the row onto the
                                    ' typed start. The following row is then moved to begin at
                                    ' that point and its duration is recomputed to its own end.
                                    If fila_actividad("duracion") = 0 Then
                                        fila_actividad("hora_fin") = String.Format("{0:00}", DateTime.Parse(txt_tiempo.Text).AddHours(0).Hour) + ":" + String.Format("{0:00}", DateTime.Parse(txt_tiempo.Text).AddHours(0).Minute)
                                        t_hora_reporte = CType(fila_actividad("hora_fin"), DateTime)
                                        If i < Me.a_dtt_actividades.Rows.Count - 1 Then
                                            a_dtt_actividades.Rows(i + 1)("hora_inicio") = String.Format("{0:00}", (t_hora_reporte.Hour)) + ":" + String.Format("{0:00}", (t_hora_reporte.Minute))


                                            a_dtt_actividades.Rows(i + 1)("duracion") = f_dbl_duracionactividadesDigitada(a_dtt_actividades.Rows(i + 1)("hora_inicio"), a_dtt_actividades.Rows(i + 1)("hora_fin"))

                                            a_dtt_actividades.Rows(i + 1)("hora_fin") = String.Format("{0:00}", t_hora_reporte.AddHours(a_dtt_actividades.Rows(i + 1)("duracion")).Hour) + ":" + String.Format("{0:00}", t_hora_reporte.AddHours(a_dtt_actividades.Rows(i + 1)("duracion")).Minute)
                                        End If
                                    Else

                                        fila_actividad("hora_fin") = fila_actividad("hora_fin")
                                    End If



                                    ' Moving a row's start also moves the previous row's end to
                                    ' the same time. The previous row's duration is recomputed so
                                    ' the two stay adjacent.
                                    t_hora_reporte = CType(fila_actividad("hora_fin"), DateTime)

                                    a_dtt_actividades.Rows(i - 1)("hora_fin") = fila_actividad("hora_inicio")
                                    a_dtt_actividades.Rows(i - 1)("duracion") = f_dbl_duracionactividadesDigitada(a_dtt_actividades.Rows(i - 1)("hora_inicio"), a_dtt_actividades.Rows(i - 1)("hora_fin"))
                                    validarPrimercambio = True
                                    t_bol_primercambio = True
                                    grd_tiempos.DataSource = a_dtt_actividades
                                    grd_tiempos.DataBind()
                                Else
                                    ' An unedited row keeps its values, and the cursor jumps to
                                    ' its stored end for the next row.
                                    t_hora_reporte = CType(fila_actividad("hora_fin"), DateTime)
                                End If
                            End If
                        End If

                    End If
                Next
                i = i + 1

            Next

            ' traer momento del primer cambio y comparar diferencia entre horas validar

            For Each fila_actividad As DataRow In a_dtt_actividades.Rows

                ' The final pass only reports problems and changes no data. The first row that
                ' starts or ends outside the report's time range, or has a negative duration, sets
                ' the message and stops the scan.
                If DateTime.Parse(fila_actividad("hora_inicio")) < DateTime.Parse(txt_horaInicio.Text) Then
                    lbl_tiemposMsg.Visible = True
                    lbl_tiemposMsg.InnerHtml = "No pueden existir horarios fuera del rango del reporte"
                    Exit For
                ElseIf DateTime.Parse(fila_actividad("hora_inicio")) > DateTime.Parse(txt_horaFin.Text) Then
                    lbl_tiemposMsg.Visible = True
                    lbl_tiemposMsg.InnerHtml = "No pueden existir horarios fuera del rango del reporte"
                    Exit For
                ElseIf DateTime.Parse(fila_actividad("hora_fin")) < DateTime.Parse(txt_horaInicio.Text) Then
                    lbl_tiemposMsg.Visible = True
                    lbl_tiemposMsg.InnerHtml = "No pueden existir horarios fuera del rango del reporte"
                    Exit For
                ElseIf DateTime.Parse(fila_actividad("hora_fin")) > DateTime.Parse(txt_horaFin.Text) Then
                    lbl_tiemposMsg.Visible = True
                    lbl_tiemposMsg.InnerHtml = "No pueden existir horarios fuera del rango del reporte"
                    Exit For
                ElseIf fila_actividad("duracion") < 0 Then
                    lbl_tiemposMsg.Visible = True
                    lbl_tiemposMsg.InnerHtml = "No se puede realizar este cambio porque lleva a un estado incoherente de horarios"
                    Exit For
                End If
            Next

            ' The label is made visible whether or not a check failed, and the grid is bound to
            ' the final table state.
            lbl_tiemposMsg.Visible = True
            grd_tiempos.DataSource = a_dtt_actividades
            grd_tiempos.DataBind()


        End If
    End Sub

End Class
