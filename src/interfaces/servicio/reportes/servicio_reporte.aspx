<%@ Page Language="C#" Inherits="samm_web.interfaces_servicio_reporte" AutoEventWireup="false" ValidateRequest="false" %>
<%-- Vista del reporte de servicio. Los controles y sus ID siguen servicio_reporte.aspx.designer.vb; los textos los pone el código. --%>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>Reporte de servicio</title>
    <script type="text/javascript" src="/node_modules/jquery/dist/jquery.min.js"></script>
    <script type="text/javascript" src="/js/servicio_reporte.js"></script>
    <style type="text/css">
        body { font-family: Arial, sans-serif; font-size: 13px; margin: 10px; }
        .seccion { border: 1px solid #ccc; padding: 8px; margin: 8px 0; }
        .seccion h3 { margin: 0 0 8px 0; font-size: 15px; }
        .dos-columnas .seccion { display: inline-block; width: 47%; margin-right: 1%; vertical-align: top; }
        .bloque { display: block; }
        .defecto-titulo { cursor: pointer; color: #337ab7; }
        .defecto-panel { display: none; }
        .mensaje-error { color: #a94442; }
        .mensaje-info { color: #31708f; }
    </style>
</head>
<body>
    <form id="frm_main" runat="server">
        <asp:ScriptManager ID="scm_reporte" runat="server" />
        <asp:HiddenField ID="hdd_oriY" runat="server" />
        <asp:HiddenField ID="hdd_oriX" runat="server" />

        <div>
            <asp:HyperLink ID="hyp_link" runat="server" ToolTip="Orden de trabajo">
                <asp:Image ID="img_sammLogo" runat="server" AlternateText="Logo" />
            </asp:HyperLink>
            <div id="sec_infoOT" runat="server">
                <div id="lbl_infoOT" runat="server"></div>
                <div id="txt_descripcionOT" runat="server"></div>
                <asp:HyperLink ID="lnk_equipo" runat="server" />
            </div>
        </div>

        <div>
            <input type="text" id="txt_columnasH" runat="server" style="display:none" />
            <asp:RadioButtonList ID="rbl_columnas" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
                <asp:ListItem Value="1" Text="Una columna" />
                <asp:ListItem Value="2" Text="Dos columnas" />
            </asp:RadioButtonList>
        </div>

        <div id="div_secciones">

        <div id="div_info" runat="server" class="seccion">
            <h3 id="lbl_secinfo" runat="server"></h3>
            <div>
                <label id="lbl_inicio" runat="server"></label>
                <asp:TextBox ID="txt_inicio" runat="server" AutoPostBack="true" />
                <asp:TextBox ID="txt_horaInicio" runat="server" />
            </div>
            <div>
                <label id="lbl_fin" runat="server"></label>
                <asp:TextBox ID="txt_fin" runat="server" AutoPostBack="true" />
                <asp:TextBox ID="txt_horaFin" runat="server" />
            </div>
            <div>
                <label id="lbl_trabajos" runat="server" class="bloque"></label>
                <asp:TextBox ID="txt_trabajos" runat="server" TextMode="MultiLine" Rows="4" Columns="60" />
                <div id="div_defectoSec" runat="server" class="defecto-titulo" data-panel="div_txtDefecto">Textos sugeridos</div>
                <div id="div_txtDefecto" runat="server" class="defecto-panel">
                    <asp:RadioButtonList ID="rbl_defecto" runat="server" AutoPostBack="true" />
                </div>
            </div>
            <div>
                <label id="lbl_compromisos" runat="server" class="bloque" visible="false"></label>
                <asp:TextBox ID="txt_compromisos" runat="server" TextMode="MultiLine" Rows="3" Columns="60" Visible="false" />
                <asp:CheckBox ID="chb_recordarCompromiso" runat="server" Visible="false" />
                <div id="div_defectoCom" runat="server" class="defecto-titulo" data-panel="div_comDefecto" visible="false">Textos sugeridos</div>
                <div id="div_comDefecto" runat="server" class="defecto-panel">
                    <asp:RadioButtonList ID="rbl_defectoCom" runat="server" AutoPostBack="true" />
                </div>
            </div>
            <div>
                <label id="lbl_codigo" runat="server" class="bloque" visible="false"></label>
                <asp:TextBox ID="txt_codigo" runat="server" Visible="false" />
                <div id="div_defectoCod" runat="server" class="defecto-titulo" data-panel="div_codDefecto" visible="false">Textos sugeridos</div>
                <div id="div_codDefecto" runat="server" class="defecto-panel">
                    <asp:RadioButtonList ID="rbl_defectoCod" runat="server" />
                </div>
            </div>
            <div>
                <label id="lbl_comentario" runat="server" class="bloque" visible="false"></label>
                <asp:TextBox ID="txt_comentario" runat="server" TextMode="MultiLine" Rows="3" Columns="60" Visible="false" />
                <div id="div_defectoComentario" runat="server" class="defecto-titulo" data-panel="div_comentarioDefecto" visible="false">Textos sugeridos</div>
                <div id="div_comentarioDefecto" runat="server" class="defecto-panel">
                    <asp:RadioButtonList ID="rbl_defectoComentario" runat="server" />
                </div>
            </div>
            <div>
                <label id="lbl_recomendaciones" runat="server" class="bloque" visible="false"></label>
                <asp:TextBox ID="txt_recomendaciones" runat="server" TextMode="MultiLine" Rows="3" Columns="60" Visible="false" />
                <asp:CheckBox ID="chb_recordarRecomendaciones" runat="server" Visible="false" />
                <div id="div_defectoRec" runat="server" class="defecto-titulo" data-panel="div_recDefecto" visible="false">Textos sugeridos</div>
                <div id="div_recDefecto" runat="server" class="defecto-panel">
                    <asp:RadioButtonList ID="rbl_defectoRec" runat="server" AutoPostBack="true" />
                </div>
            </div>
            <div>
                <label id="lbl_diagnostico" runat="server" class="bloque" visible="false"></label>
                <asp:TextBox ID="txt_diagnostico" runat="server" TextMode="MultiLine" Rows="3" Columns="60" Visible="false" />
            </div>
        </div>

        <div id="div_tecnicos" runat="server" class="seccion">
            <h3 id="lbl_sectecnicos" runat="server"></h3>
            <label id="lbl_tecnico" runat="server"></label>
            <asp:CheckBox ID="chb_grupo" runat="server" AutoPostBack="true" />
            <asp:DropDownList ID="drp_tecnicos" runat="server" AutoPostBack="true" />
            <asp:GridView ID="grd_tecnicos" runat="server" AutoGenerateColumns="false">
                <Columns>
                    <asp:BoundField DataField="tecnico" HeaderText="Técnico" />
                    <asp:TemplateField>
                        <ItemTemplate>
                            <asp:LinkButton ID="lnk_eliminarTecnico" runat="server" CommandName="eliminar" CommandArgument='<%# Eval("id") %>' Text="Quitar" />
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>

        <div id="div_chequeo" runat="server" class="seccion">
            <h3 id="lbl_secchequeo" runat="server"></h3>
            <label id="lbl_chequeo" runat="server"></label>
            <asp:DropDownList ID="drp_chequeo" runat="server" AutoPostBack="true" />
            <span id="lbl_mensajechequeo" runat="server" class="mensaje-info"></span>
            <asp:GridView ID="grd_chequeo" runat="server" AutoGenerateColumns="false">
                <Columns>
                    <asp:TemplateField HeaderText="Atributo">
                        <ItemTemplate>
                            <asp:HiddenField ID="hdd_id" runat="server" Value='<%# Eval("id") %>' />
                            <asp:HiddenField ID="hdd_idatributo" runat="server" Value='<%# Eval("id_atributo") %>' />
                            <asp:Label ID="lbl_atributo" runat="server" Text='<%# Eval("cat_atributo_atributo") %>' />
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Valor">
                        <ItemTemplate>
                            <asp:TextBox ID="txt_valor" runat="server" />
                            <asp:TextBox ID="txt_hora" runat="server" />
                            <asp:DropDownList ID="drp_valor" runat="server" />
                            <asp:CheckBoxList ID="chb_valor" runat="server" RepeatLayout="Flow" ClientIDMode="AutoID" />
                            <asp:TextBox ID="txtDescList" runat="server" />
                            <asp:TextBox ID="txt_valorVariables" runat="server" Visible="false" />
                            <asp:RequiredFieldValidator ID="rfv_texto" runat="server" ControlToValidate="txt_valor" ValidationGroup="atr" Display="Dynamic" Text="*" ErrorMessage="Dato obligatorio" CssClass="mensaje-error" Enabled="false" />
                            <asp:RequiredFieldValidator ID="rfv_lista" runat="server" ControlToValidate="drp_valor" InitialValue="0" ValidationGroup="atr" Display="Dynamic" Text="*" ErrorMessage="Seleccione una opción" CssClass="mensaje-error" Enabled="false" />
                            <asp:RegularExpressionValidator ID="rev_numerico" runat="server" ControlToValidate="txt_valor" ValidationExpression="^-?\d+([.,]\d+)?$" ValidationGroup="atr" Display="Dynamic" Text="*" ErrorMessage="Solo números" CssClass="mensaje-error" />
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>

        <div id="div_tiempos" runat="server" class="seccion">
            <div id="lbl_tiemposMsg" runat="server" class="mensaje-info"></div>
            <h3 id="lbl_sectiempos" runat="server"></h3>
            <label id="lbl_tempario" runat="server">Temparios</label>
            <div id="div_menu" runat="server"></div>
            <div id="div_defectotempario" runat="server" class="defecto-titulo" data-panel="div_tempariodefecto">Textos sugeridos</div>
            <div id="div_tempariodefecto" runat="server" class="defecto-panel">
                <asp:RadioButtonList ID="rfd_defectoCod" runat="server" />
            </div>
            <div id="sec_actividades" runat="server">
                <div>
                    <label id="lbl_actividad" runat="server"></label>
                    <label id="lbl_cantidad" runat="server" visible="false">Cantidad</label>
                </div>
                <asp:CheckBox ID="cbl_mostrarTodo" runat="server" AutoPostBack="true" />
                <asp:CheckBox ID="cbl_selecTodo" runat="server" AutoPostBack="true" />
                <asp:CheckBoxList ID="cbl_actividades" runat="server" />
                <asp:CheckBoxList ID="cbl_actividadesTodas" runat="server" AutoPostBack="true" Visible="false" />
                <asp:GridView ID="grd_actividadesMin" runat="server" AutoGenerateColumns="false" />
                <asp:TextBox ID="txt_actividades" runat="server" Visible="false" />
            </div>
            <asp:GridView ID="grd_actividadesReportes" runat="server" AutoGenerateColumns="false" ShowHeader="false" GridLines="None">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate>
                            <asp:CheckBox ID="chb_actividad" runat="server" Text='<%# Eval("textoDescripcion") %>' AutoPostBack="true" OnCheckedChanged="chb_actividad_CheckedChanged" />
                            <asp:Label ID="lbl_id" runat="server" Text='<%# Eval("idCatalogo") %>' Visible="false" />
                            <asp:Label ID="lbl_valor" runat="server" Text='<%# Eval("codigoInventario") %>' Visible="false" />
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <ItemTemplate>
                            <asp:TextBox ID="txt_tiempo" runat="server" Columns="6" Visible='<%# System.Convert.ToBoolean(Eval("tiempoEstado")) %>' />
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
            <asp:TextBox ID="hActividad" runat="server" AutoPostBack="true" style="display:none" />
            <asp:GridView ID="grd_tiempos" runat="server" AutoGenerateColumns="false">
                <Columns>
                    <asp:TemplateField HeaderText="Actividad">
                        <ItemTemplate>
                            <asp:Label ID="lbl_actividad" runat="server" Text='<%# Eval("actividad") %>' />
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Inicio">
                        <ItemTemplate>
                            <asp:TextBox ID="txt_horaInicioActividad" runat="server" Columns="5" Text='<%# Eval("hora_inicio") %>' />
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Fin">
                        <ItemTemplate>
                            <asp:TextBox ID="txt_horaFinActividad" runat="server" Columns="5" Text='<%# Eval("hora_fin") %>' />
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Duración (h)">
                        <ItemTemplate>
                            <asp:TextBox ID="txt_duracion" runat="server" Columns="8" Text='<%# Eval("duracion") %>' />
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <ItemTemplate>
                            <asp:Button ID="btn_actualizarTiempo" runat="server" CommandName="actualizar" Text="Actualizar" />
                            <asp:ImageButton ID="imb_eliminar" runat="server" CommandName="eliminar" CommandArgument='<%# Eval("id") %>' AlternateText="Eliminar" ToolTip="Eliminar" />
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
            <asp:ImageButton ID="imb_actualizarBTN" runat="server" AlternateText="Actualizar tiempos" ToolTip="Actualizar tiempos" />
        </div>

        <asp:Panel ID="Panel1" runat="server" style="display:none">
            <asp:Button ID="imb_actualizar" runat="server" Text="Actualizar" />
        </asp:Panel>

        <div id="div_sec_horometro" runat="server" class="seccion">
            <label id="lbl_name_horometro" runat="server"></label>
            <label id="lbl_horometro" runat="server"></label>
            <asp:TextBox ID="txt_horometro" runat="server" />
        </div>

        <div id="div_Estado" runat="server" class="seccion">
            <h3 id="lbl_estado" runat="server"></h3>
            <label id="lbl_horometross" runat="server" visible="false"></label>
            <asp:TextBox ID="txt_horometrossss" runat="server" Visible="false" />
            <span id="lbl_sinEquipos" runat="server" class="mensaje-info"></span>
            <asp:Repeater ID="rpt_componentes" runat="server">
                <ItemTemplate>
                    <div>
                        <asp:HiddenField ID="hd_idEquipo" runat="server" />
                        <asp:Label ID="lbl_nombrecomponente" runat="server" />
                        <asp:DropDownList ID="drp_equipo_componente" runat="server" />
                    </div>
                </ItemTemplate>
            </asp:Repeater>
        </div>

        <div id="div_variables" runat="server" class="seccion">
            <h3 id="lbl_secvariables" runat="server"></h3>
            <span id="lbl_sinVariables" runat="server" class="mensaje-info">No hay variables</span>
            <asp:Repeater ID="rpt_variables" runat="server">
                <ItemTemplate>
                    <div>
                        <asp:HiddenField ID="hd_idEquipo" runat="server" Value='<%# Eval("id") %>' />
                        <asp:Label ID="lbl_nombreEquipo" runat="server" Font-Bold="true" />
                        <asp:GridView ID="grd_atributosVariables" runat="server" ClientIDMode="AutoID" AutoGenerateColumns="false" ShowHeader="false" GridLines="None" OnRowDataBound="grd_atributosVariables_RowDataBound">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate>
                                        <label id="lbl_atributosVariables" runat="server"><%# Eval("cat_atributo_atributo") %></label>
                                        <asp:HiddenField ID="hdd_id" runat="server" Value='<%# Eval("id_atributo") %>' />
                                        <asp:HiddenField ID="hdd_detalle" runat="server" Value='<%# Eval("detalle") %>' />
                                        <asp:HiddenField ID="hdd_minimo" runat="server" Value='<%# Eval("valorminimo") %>' />
                                        <asp:HiddenField ID="hdd_maximo" runat="server" Value='<%# Eval("valormaximo") %>' />
                                    </ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <ItemTemplate>
                                        <asp:TextBox ID="txt_valorVariables" runat="server" Columns="10" />
                                        <asp:RequiredFieldValidator ID="rfv_textoVariables" runat="server" ControlToValidate="txt_valorVariables" ValidationGroup="atr" Display="Dynamic" Text="*" ErrorMessage="Dato obligatorio" CssClass="mensaje-error" Enabled="false" />
                                    </ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </div>
                </ItemTemplate>
            </asp:Repeater>
        </div>

        <div id="div_gastos" runat="server" class="seccion">
            <h3 id="lbl_secgastos" runat="server"></h3>
            <label id="lbl_subCat" runat="server"></label>
            <asp:DropDownList ID="drp_subCat" runat="server" AutoPostBack="true" />
            <label id="lbl_gastos" runat="server"></label>
            <asp:DropDownList ID="drp_gastos" runat="server" AutoPostBack="true" />
            <asp:GridView ID="grd_gastos" runat="server" AutoGenerateColumns="false">
                <Columns>
                    <asp:BoundField DataField="gasto" HeaderText="Gasto" />
                    <asp:BoundField DataField="codigoinventario" HeaderText="Código" />
                    <asp:TemplateField HeaderText="Descripción">
                        <ItemTemplate>
                            <asp:TextBox ID="txt_gastoDescripcion" runat="server" />
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Cantidad">
                        <ItemTemplate>
                            <asp:TextBox ID="txt_cantidad" runat="server" Columns="6" Text='<%# Eval("cantidad") %>' />
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Valor">
                        <ItemTemplate>
                            <asp:TextBox ID="txt_valor" runat="server" Columns="10" Text='<%# Eval("valor") %>' />
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <ItemTemplate>
                            <asp:ImageButton ID="imb_eliminar" runat="server" CommandName="eliminar" CommandArgument='<%# Eval("id") %>' AlternateText="Eliminar" ToolTip="Eliminar" />
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>

        <div id="div_fallas" runat="server" class="seccion">
            <h3 id="lbl_secfalla" runat="server"></h3>
            <span id="lbl_sinFallas" runat="server" class="mensaje-info"></span>
            <label id="lbl_falla" runat="server"></label>
            <asp:HiddenField ID="hd_idCatEquipo" runat="server" />
            <asp:GridView ID="grd_falla" runat="server" ClientIDMode="AutoID" AutoGenerateColumns="false" ShowHeader="false" GridLines="None">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate>
                            <asp:CheckBox ID="cbl_falla" runat="server" Text='<%# Eval("falla") %>' TabIndex='<%# System.Convert.ToInt16(Eval("id_falla")) %>' AutoPostBack="true" OnCheckedChanged="cbl_falla_CheckedChanged" />
                            <asp:Label ID="lbl_falla_causas" runat="server" Visible="false" CssClass="bloque" />
                            <asp:CheckBoxList ID="cbl_falla_causa" runat="server" Visible="false" RepeatLayout="Flow" />
                            <asp:Label ID="lbl_falla_efectos" runat="server" Visible="false" CssClass="bloque" />
                            <asp:CheckBoxList ID="cbl_falla_efecto" runat="server" Visible="false" RepeatLayout="Flow" />
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>

        <div id="div_sugeridos" runat="server" class="seccion">
            <h3 id="lbl_sugeridos" runat="server"></h3>
            <label id="lbl_modelos" runat="server">Modelo</label>
            <asp:DropDownList ID="drp_modelos" runat="server" />
            <label id="lbl_tipoDocumento" runat="server">Tipo de documento</label>
            <asp:DropDownList ID="drp_documento" runat="server" />
            <label id="lbl_tipoCatalogo" runat="server">Tipo de catálogo</label>
            <asp:DropDownList ID="drp_tipoCatalogo" runat="server" AutoPostBack="true" />
            <label id="lbl_catalogo" runat="server" class="bloque">Catálogo</label>
            <asp:CheckBoxList ID="cbl_catalogos" runat="server" AutoPostBack="true" />
            <div id="txt_sugeridos" runat="server">
                <input type="text" id="txt_listaCatalogos" runat="server" />
            </div>
            <span id="lbl_cantidadCatalogo" runat="server" class="mensaje-info"></span>
            <asp:TextBox ID="hCatalogo" runat="server" AutoPostBack="true" style="display:none" />
            <label id="lbl_sugeridoRespuesta" runat="server" class="bloque">Catálogos sugeridos</label>
            <ul id="msg_infoSug" runat="server" class="mensaje-info"></ul>
            <ul id="msg_errorSug" runat="server" class="mensaje-error"></ul>
            <div id="grd_catalogo" runat="server">
                <asp:GridView ID="grd_catalogosSug" runat="server" AutoGenerateColumns="false">
                    <Columns>
                        <asp:BoundField DataField="nombreDocumento" HeaderText="Documento" />
                        <asp:BoundField DataField="catalogo" HeaderText="Catálogo" />
                        <asp:TemplateField HeaderText="Cantidad">
                            <ItemTemplate>
                                <asp:TextBox ID="txt_cantidad" runat="server" Columns="6" Text='<%# Eval("cantidad") %>' />
                            </ItemTemplate>
                        </asp:TemplateField>
                        <asp:TemplateField>
                            <ItemTemplate>
                                <asp:LinkButton ID="lnk_eliminarSugerido" runat="server" CommandName="eliminar" CommandArgument='<%# Eval("id") %>' Text="Quitar" />
                            </ItemTemplate>
                        </asp:TemplateField>
                    </Columns>
                </asp:GridView>
            </div>
        </div>

        <div id="div_tarea" runat="server" class="seccion" visible="false">
            <h3 id="lbl_tareas" runat="server"></h3>
            <label id="lbl_porcentajes" runat="server"></label>
            <asp:GridView ID="grd_tareas" runat="server" AutoGenerateColumns="false" ShowHeader="false">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate>
                            <asp:HiddenField ID="tarea_id" runat="server" Value='<%# Eval("id") %>' />
                            <asp:Label ID="lbl_tarea" runat="server" Text='<%# Eval("tarea") %>' />
                        </ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <ItemTemplate>
                            <asp:TextBox ID="txt_tarea" runat="server" Columns="4" Text='<%# Eval("porcentajeAvance") %>' /> %
                        </ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
        </div>

        <div id="div_evaluacion" runat="server" class="seccion">
            <h3 id="lbl_evaluacion" runat="server"></h3>
            <label id="lbl_encuestado" runat="server"></label>
            <asp:TextBox ID="txt_encuestado" runat="server" />
            <label id="lbl_tipoevaluacion" runat="server"></label>
            <asp:DropDownList ID="drp_evaluacion" runat="server" AutoPostBack="true"><asp:ListItem Text="-Seleccione-" Value="0" /></asp:DropDownList>
            <asp:DataList ID="dtlDatos" runat="server">
                <ItemTemplate>
                    <asp:Label ID="lbl_id" runat="server" Text='<%# Eval("id") %>' Visible="false" />
                    <asp:Label ID="lbl_pregunta" runat="server" Text='<%# Eval("pregunta") %>' />
                    <asp:RadioButtonList ID="rblOpciones" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow" />
                </ItemTemplate>
            </asp:DataList>
            <asp:Label ID="lbl_observaciones" runat="server" CssClass="bloque" Text="Observaciones" />
            <asp:TextBox ID="tbox_observaciones" runat="server" TextMode="MultiLine" Rows="3" Columns="60" />
        </div>

        <div id="div_canalServicio" runat="server" class="seccion">
            <h3 id="lbl_canalServicio" runat="server"></h3>
            <span id="Label2" runat="server"></span>
            <label id="lbl_tipoCanalServicio" runat="server">Canal</label>
            <asp:DropDownList ID="drp_canalServicio" runat="server" />
        </div>

        </div>

        <ul id="msg_Info" runat="server" class="mensaje-info"></ul>
        <ul id="msg_Error" runat="server" class="mensaje-error"></ul>

        <div id="div_Archivo" runat="server" visible="false">
            <span id="Span2" runat="server"></span>
            <asp:LinkButton ID="lnk_Archivo" runat="server" Text="Archivos" />
        </div>
        <div id="div2" runat="server"></div>
        <div id="div3" runat="server">
            <asp:RadioButtonList ID="RadioButtonList1" runat="server" RepeatLayout="Flow" />
        </div>

        <div id="loading_guardar" style="display:none">Guardando...</div>
        <div>
            <asp:LinkButton ID="lnk_guardar" runat="server"><span id="saveIcon" runat="server" class="saveIcon">&#128190;</span><span id="loaderG" runat="server" class="loaderG">&#8987;</span> Guardar</asp:LinkButton>
            &nbsp;
            <asp:LinkButton ID="lnk_firmar" runat="server"><span id="signIconI" runat="server" class="signIconI">&#9998;</span><span id="signIcon" runat="server" class="signIcon">&#8987;</span> Firmar</asp:LinkButton>
            &nbsp;
            <asp:LinkButton ID="lnk_cancela" runat="server" Text="Cancelar" CausesValidation="false" />
        </div>
    </form>
</body>
</html>
