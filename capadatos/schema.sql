-- SQLite schema of the data layer: tables, one view [view_<table>] per table (t.* plus the joined
-- columns named <table>_<column>) and the settings rows the page reads.
-- Subtype tables share the id of their parent row: [doc_documento.ot].id = doc_documento.id,
-- [cat_catalogo.actividad|equipo|otro].id = cat_catalogo.id.
-- Only id and active are NOT NULL: columnas.f_dtt_columnas reports a NOT NULL column without a default
-- as mandatory, and the page asks for such a column (ort_reporteTecnico.diagnostico) before it saves.

-- doc_ --------------------------------------------------------------------------------------------
CREATE TABLE [doc_documento] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    prefijo TEXT, documento_numero INTEGER, documento TEXT, id_subtipoDocumento INTEGER,
    id_usuario_asignado INTEGER, id_estadoTipoDocumento INTEGER);
CREATE TABLE [doc_documento.ot] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_equipo INTEGER, id_tercero_proveedor INTEGER, diagnosticoInicial TEXT);
CREATE TABLE [doc_tipoDocumento] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    tipoDocumento TEXT);
CREATE TABLE [doc_subtipoDocumento] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    subtipoDocumento TEXT, id_tipoDocumento INTEGER, cantidadAuxiliar BIT DEFAULT 0);
-- document states; cierraDocumento: a document in this state can no longer be edited
CREATE TABLE [doc_estadoTipoDocumento] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    estadoTipoDocumento TEXT, codigo TEXT, cierraDocumento BIT DEFAULT 0);
CREATE TABLE [doc_itemDocumento] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_documento INTEGER, itemDocumento TEXT, id_itemDocumento_superior INTEGER, id_catalogo INTEGER,
    cantidadPlaneado REAL, cantidadEjecutado REAL, cantAuxiliar REAL, esUrgente BIT DEFAULT 0);
CREATE TABLE [doc_tarea] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_documento INTEGER, tarea TEXT, porcentajeAvance INTEGER);
CREATE TABLE [doc_evaluacion] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    evaluacion TEXT, id_subTipodocumento INTEGER);
CREATE TABLE [doc_pregunta] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_evaluacion INTEGER, pregunta TEXT, orden INTEGER, activa BIT DEFAULT 1);
CREATE TABLE [doc_opcionRespuesta] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_pregunta INTEGER, opcionRespuesta TEXT, orden INTEGER, activa BIT DEFAULT 1);
CREATE TABLE [doc_documento_evaluacion] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_documento INTEGER, id_evaluacion INTEGER, personaEncuestada TEXT, fechaEncuesta_ff DATETIME, observaciones TEXT);
CREATE TABLE [doc_documento_opcionRespuesta] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_documento INTEGER, id_pregunta INTEGER, id_opcionRespuesta INTEGER);
CREATE TABLE [doc_documentoComentario] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_documento INTEGER, documentoComentario TEXT, comentario TEXT, fechaRecordar_fh DATETIME, fechaOriginal DATETIME,
    id_usuarioOriginal INTEGER, id_usuario INTEGER);
CREATE TABLE [doc_documento.ot_pruebaCheckList] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    [id_documento.ot] INTEGER, id_pruebaCheckList INTEGER);
CREATE TABLE [doc_pendienteDocumento] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_documento INTEGER, id_tipoDocumento INTEGER, id_catalogo INTEGER, id_reporteTecnico INTEGER, cantidad REAL);
CREATE TABLE [doc_documento_catalogo.tempario] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_documento INTEGER, [id_catalogo.tempario] INTEGER);

-- cat_ --------------------------------------------------------------------------------------------
CREATE TABLE [cat_tipoCatalogo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    tipoCatalogo TEXT);
CREATE TABLE [cat_subtipoCatalogo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    subtipoCatalogo TEXT, id_tipoCatalogo INTEGER);
-- codigo groups catalog rows (e.g. 'SAMMVF': the fixed-visit activities)
CREATE TABLE [cat_catalogo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    catalogo TEXT, codigoInventario TEXT, codigo TEXT, id_subtipoCatalogo INTEGER);
CREATE TABLE [cat_catalogo.actividad] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    [catalogo.actividad] TEXT, duracionEstimada REAL);
-- manejaHorometro is INTEGER: the page reads it into an Integer and compares it with 1
CREATE TABLE [cat_catalogo.equipo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    [catalogo.equipo] TEXT, manejaHorometro INTEGER DEFAULT 0);
CREATE TABLE [cat_catalogo.otro] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    [catalogo.otro] TEXT, costo REAL, periodoalquiler INTEGER);
CREATE TABLE [cat_catalogo.tempario] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    [catalogo.tempario] TEXT);
CREATE TABLE [cat_pruebaCheckList] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    pruebaCheckList TEXT);
CREATE TABLE [cat_catalogo.equipo_pruebaCheckList] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    [id_catalogo.equipo] INTEGER, id_pruebaCheckList INTEGER);
CREATE TABLE [cat_seccionAtributo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    seccionAtributo TEXT, orden INTEGER);
-- id_tipoAtributo: 1 text, 2 number, 3 date and time, 4/9/10 list, 5 checkbox list, 6 comment
CREATE TABLE [cat_atributo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    atributo TEXT, id_tipoAtributo INTEGER, id_seccionAtributo INTEGER, esVariable BIT DEFAULT 0,
    esObligatorio BIT DEFAULT 0, valormaximo REAL, valorminimo REAL, valorDefecto TEXT, orden INTEGER);
-- the attributes of a checklist; pruebaCheckList_atributo is the checklist's default for the attribute
CREATE TABLE [cat_pruebaCheckList_atributo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_pruebaCheckList INTEGER, id_atributo INTEGER, pruebaCheckList_atributo TEXT, obligatorio BIT DEFAULT 0,
    orden INTEGER);

-- equ_ --------------------------------------------------------------------------------------------
CREATE TABLE [equ_estadoEquipo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    estadoEquipo TEXT);
-- id_equipo: the parent equipment of a component (0 for a top-level one)
CREATE TABLE [equ_equipo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    equipo TEXT, id_equipo INTEGER DEFAULT 0, [id_catalogo.equipo] INTEGER, id_estadoEquipo INTEGER,
    id_tercero INTEGER, id_tercero_servicio INTEGER, id_sucursal INTEGER, horometroActual REAL, ultimaLectura_fh DATETIME);
CREATE TABLE [equ_opcionAtributo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_atributo INTEGER, opcionAtributo TEXT, orden INTEGER);
CREATE TABLE [equ_equipoAtributo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_equipo INTEGER, id_atributo INTEGER, id_opcionAtributo INTEGER, equipoAtributo TEXT, fecha_ff DATETIME,
    [id_documento.ot] INTEGER, id_reporteTecnico INTEGER, id_pruebaCheckList INTEGER);
CREATE TABLE [equ_trazabilidad] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_equipo INTEGER, id_estadoEquipo INTEGER, id_tipoTrazabilidad INTEGER, id_documento INTEGER,
    id_reporteTecnico INTEGER, id_tercero INTEGER, id_sucursal INTEGER, horometro REAL, fecha_ff DATETIME, observacion TEXT);
CREATE TABLE [equ_falla] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    falla TEXT);
-- a failure of an equipment catalog with one cause or one effect (0 when none); both are equ_falla rows
CREATE TABLE [equ_analisisFalla] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    [id_catalogo.equipo] INTEGER, id_falla INTEGER, id_falla_causa INTEGER DEFAULT 0,
    id_falla_efecto INTEGER DEFAULT 0);

-- ort_ --------------------------------------------------------------------------------------------
CREATE TABLE [ort_canalAtencion] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    canalAtencion TEXT);
CREATE TABLE [ort_reporteTecnico] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    trabajos TEXT, recomendaciones TEXT, diagnostico TEXT, compromisos TEXT, codigo TEXT, fecha_fh DATETIME,
    duracion REAL, latitud TEXT, longitud TEXT, id_canalAtencion INTEGER, id_programacion INTEGER, id_usuario INTEGER,
    id_gasto INTEGER);
-- id_tipoProgramacion: 1, 2, 3 (work order visits) or 6 (the time of a technical report);
-- id_programacion: the schedule this one belongs to
CREATE TABLE [ort_programacion] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    programacion TEXT, comentario TEXT, id_tipoProgramacion INTEGER, [id_documento.ot] INTEGER, id_usuario INTEGER,
    desde_fh DATETIME, hasta_fh DATETIME, duracion REAL, id_reporteTecnico INTEGER, id_programacion INTEGER,
    [id_catalogo.actividad] INTEGER DEFAULT 0);

-- gas_ --------------------------------------------------------------------------------------------
CREATE TABLE [gas_gasto] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    gasto TEXT, concepto TEXT, numero INTEGER, fecha_ff DATETIME, id_tipogasto INTEGER, id_estadoTipoDocumento INTEGER,
    id_usuario_solicitante INTEGER);
CREATE TABLE [gas_detalleGasto] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_gasto INTEGER, id_catalogo INTEGER, detalleGasto TEXT, valor REAL, cantidad REAL, fecha_ff DATETIME);
CREATE TABLE [gas_documento.ot_detalleGasto] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    [id_documento.ot] INTEGER, id_detalleGasto INTEGER);

-- seg_, ter_, gen_, gui_, rep_ -----------------------------------------------------------------------
CREATE TABLE [seg_cargo] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    cargo TEXT, estecnico BIT DEFAULT 0);
CREATE TABLE [seg_usuario] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    usuario TEXT, nombre TEXT, id_grupo INTEGER, id_cargo INTEGER, id_rol INTEGER, habilitado BIT DEFAULT 1);
-- user preferences (module web): llave -> valor per user
CREATE TABLE [seg_preferencia] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_usuario INTEGER, llave TEXT, valor TEXT);
CREATE TABLE [ter_tercero] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    tercero TEXT, esProveedor BIT DEFAULT 0);
-- a contact of a tercero that is also a user of the application
CREATE TABLE [ter_contacto] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    contacto TEXT, id_tercero INTEGER, id_usuario INTEGER);
CREATE TABLE [gen_config] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    modulo TEXT, config TEXT, valor TEXT, descripcion TEXT);
CREATE TABLE [gui_campoTexto] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    campoTexto_codigo TEXT, id_funcionalidad INTEGER);
CREATE TABLE [gui_textoDefecto] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_campoTexto INTEGER, textoDefecto TEXT, texto TEXT);
-- report definitions, found by ruta
CREATE TABLE [rep_reporte] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    reporte TEXT, ruta TEXT);

-- views -------------------------------------------------------------------------------------------
CREATE VIEW [view_doc_documento] AS SELECT t.*, e.codigo AS doc_estadoTipoDocumento_codigo,
    e.cierraDocumento AS doc_estadoTipoDocumento_cierraDocumento
    FROM [doc_documento] t LEFT JOIN [doc_estadoTipoDocumento] e ON e.id = t.id_estadoTipoDocumento;
CREATE VIEW [view_doc_documento.ot] AS SELECT t.*, d.prefijo AS doc_documento_prefijo,
    d.documento_numero AS doc_documento_documento_numero, d.documento AS doc_documento_documento
    FROM [doc_documento.ot] t LEFT JOIN [doc_documento] d ON d.id = t.id;
CREATE VIEW [view_doc_tipoDocumento] AS SELECT t.* FROM [doc_tipoDocumento] t;
CREATE VIEW [view_doc_subtipoDocumento] AS SELECT t.* FROM [doc_subtipoDocumento] t;
CREATE VIEW [view_doc_estadoTipoDocumento] AS SELECT t.* FROM [doc_estadoTipoDocumento] t;
CREATE VIEW [view_doc_itemDocumento] AS SELECT t.*, c.id_subtipoCatalogo AS cat_catalogo_id_subtipoCatalogo,
    c.catalogo AS cat_catalogo_catalogo, c.codigoInventario AS cat_catalogo_codigoInventario
    FROM [doc_itemDocumento] t LEFT JOIN [cat_catalogo] c ON c.id = t.id_catalogo;
CREATE VIEW [view_doc_tarea] AS SELECT t.* FROM [doc_tarea] t;
CREATE VIEW [view_doc_evaluacion] AS SELECT t.* FROM [doc_evaluacion] t;
CREATE VIEW [view_doc_pregunta] AS SELECT t.* FROM [doc_pregunta] t;
CREATE VIEW [view_doc_opcionRespuesta] AS SELECT t.* FROM [doc_opcionRespuesta] t;
CREATE VIEW [view_doc_documento_evaluacion] AS SELECT t.* FROM [doc_documento_evaluacion] t;
CREATE VIEW [view_doc_documento_opcionRespuesta] AS SELECT t.* FROM [doc_documento_opcionRespuesta] t;
CREATE VIEW [view_doc_documentoComentario] AS SELECT t.* FROM [doc_documentoComentario] t;
CREATE VIEW [view_doc_documento.ot_pruebaCheckList] AS SELECT t.*, p.pruebaCheckList AS cat_pruebaCheckList_pruebaCheckList
    FROM [doc_documento.ot_pruebaCheckList] t LEFT JOIN [cat_pruebaCheckList] p ON p.id = t.id_pruebaCheckList;
CREATE VIEW [view_doc_pendienteDocumento] AS SELECT t.* FROM [doc_pendienteDocumento] t;
CREATE VIEW [view_doc_documento_catalogo.tempario] AS SELECT t.*, c.[catalogo.tempario] AS [cat_catalogo.tempario_catalogo.tempario]
    FROM [doc_documento_catalogo.tempario] t LEFT JOIN [cat_catalogo.tempario] c ON c.id = t.[id_catalogo.tempario];

CREATE VIEW [view_cat_tipoCatalogo] AS SELECT t.* FROM [cat_tipoCatalogo] t;
CREATE VIEW [view_cat_subtipoCatalogo] AS SELECT t.*, p.tipoCatalogo AS cat_tipoCatalogo_tipoCatalogo
    FROM [cat_subtipoCatalogo] t LEFT JOIN [cat_tipoCatalogo] p ON p.id = t.id_tipoCatalogo;
CREATE VIEW [view_cat_catalogo] AS SELECT t.*, s.subtipoCatalogo AS cat_subtipoCatalogo_subtipoCatalogo,
    s.id_tipoCatalogo AS cat_subtipoCatalogo_id_tipoCatalogo
    FROM [cat_catalogo] t LEFT JOIN [cat_subtipoCatalogo] s ON s.id = t.id_subtipoCatalogo;
CREATE VIEW [view_cat_catalogo.actividad] AS SELECT t.*, c.codigoInventario AS cat_catalogo_actividad_codigoInventario,
    c.codigo AS cat_catalogo_actividad_catalogo_codigo, c.id_subtipoCatalogo AS cat_catalogo_actividad_id_subtipoCatalogo
    FROM [cat_catalogo.actividad] t LEFT JOIN [cat_catalogo] c ON c.id = t.id;
CREATE VIEW [view_cat_catalogo.equipo] AS SELECT t.*, c.codigoInventario AS cat_catalogo_equipo_codigoInventario
    FROM [cat_catalogo.equipo] t LEFT JOIN [cat_catalogo] c ON c.id = t.id;
CREATE VIEW [view_cat_catalogo.otro] AS SELECT t.*, c.codigoInventario AS cat_catalogo_otro_codigoInventario,
    c.id_subtipoCatalogo AS cat_catalogo_otro_id_subtipoCatalogo
    FROM [cat_catalogo.otro] t LEFT JOIN [cat_catalogo] c ON c.id = t.id;
CREATE VIEW [view_cat_catalogo.tempario] AS SELECT t.* FROM [cat_catalogo.tempario] t;
CREATE VIEW [view_cat_pruebaCheckList] AS SELECT t.* FROM [cat_pruebaCheckList] t;
CREATE VIEW [view_cat_catalogo.equipo_pruebaCheckList] AS SELECT t.*, p.pruebaCheckList AS cat_pruebaCheckList_pruebaCheckList
    FROM [cat_catalogo.equipo_pruebaCheckList] t LEFT JOIN [cat_pruebaCheckList] p ON p.id = t.id_pruebaCheckList;
CREATE VIEW [view_cat_seccionAtributo] AS SELECT t.* FROM [cat_seccionAtributo] t;
CREATE VIEW [view_cat_atributo] AS SELECT t.*, s.seccionAtributo AS cat_seccionAtributo_seccionAtributo,
    s.orden AS cat_seccionAtributo_orden
    FROM [cat_atributo] t LEFT JOIN [cat_seccionAtributo] s ON s.id = t.id_seccionAtributo;
CREATE VIEW [view_cat_pruebaCheckList_atributo] AS SELECT t.*, a.atributo AS cat_atributo_atributo,
    a.id_tipoAtributo AS cat_atributo_id_tipoAtributo, a.id_seccionAtributo AS cat_atributo_id_seccionAtributo,
    a.valorDefecto AS cat_atributo_valorDefecto, a.orden AS cat_atributo_orden,
    s.seccionAtributo AS cat_seccionAtributo_seccionAtributo, s.orden AS cat_seccionAtributo_orden
    FROM [cat_pruebaCheckList_atributo] t LEFT JOIN [cat_atributo] a ON a.id = t.id_atributo
    LEFT JOIN [cat_seccionAtributo] s ON s.id = a.id_seccionAtributo;

CREATE VIEW [view_equ_estadoEquipo] AS SELECT t.* FROM [equ_estadoEquipo] t;
CREATE VIEW [view_equ_equipo] AS SELECT t.*, c.[catalogo.equipo] AS [cat_catalogo.equipo_catalogo.equipo],
    c.manejaHorometro AS [cat_catalogo.equipo_manejaHorometro], e.estadoEquipo AS equ_estadoEquipo_estadoEquipo
    FROM [equ_equipo] t LEFT JOIN [cat_catalogo.equipo] c ON c.id = t.[id_catalogo.equipo]
    LEFT JOIN [equ_estadoEquipo] e ON e.id = t.id_estadoEquipo;
CREATE VIEW [view_equ_opcionAtributo] AS SELECT t.* FROM [equ_opcionAtributo] t;
CREATE VIEW [view_equ_equipoAtributo] AS SELECT t.*, a.atributo AS cat_atributo_atributo,
    a.id_tipoAtributo AS cat_atributo_id_tipoAtributo, a.id_seccionAtributo AS cat_atributo_id_seccionAtributo,
    a.esVariable AS cat_atributo_esVariable, o.opcionAtributo AS equ_opcionAtributo_opcionAtributo
    FROM [equ_equipoAtributo] t LEFT JOIN [cat_atributo] a ON a.id = t.id_atributo
    LEFT JOIN [equ_opcionAtributo] o ON o.id = t.id_opcionAtributo;
CREATE VIEW [view_equ_trazabilidad] AS SELECT t.* FROM [equ_trazabilidad] t;
CREATE VIEW [view_equ_falla] AS SELECT t.* FROM [equ_falla] t;
CREATE VIEW [view_equ_analisisFalla] AS SELECT t.*, f.falla AS equ_falla_falla, fc.falla AS equ_falla_causa_falla,
    fe.falla AS equ_falla_efecto_falla
    FROM [equ_analisisFalla] t LEFT JOIN [equ_falla] f ON f.id = t.id_falla
    LEFT JOIN [equ_falla] fc ON fc.id = t.id_falla_causa LEFT JOIN [equ_falla] fe ON fe.id = t.id_falla_efecto;

CREATE VIEW [view_ort_canalAtencion] AS SELECT t.* FROM [ort_canalAtencion] t;
CREATE VIEW [view_ort_reporteTecnico] AS SELECT t.* FROM [ort_reporteTecnico] t;
CREATE VIEW [view_ort_programacion] AS SELECT t.*, u.usuario AS seg_usuario_usuario, u.nombre AS seg_usuario_nombre,
    r.trabajos AS ort_reporteTecnico_trabajos, d.prefijo AS doc_documento_ot_prefijo,
    d.documento_numero AS doc_documento_ot_documento_numero,
    a.[catalogo.actividad] AS [cat_catalogo.actividad_catalogo.actividad]
    FROM [ort_programacion] t LEFT JOIN [seg_usuario] u ON u.id = t.id_usuario
    LEFT JOIN [ort_reporteTecnico] r ON r.id = t.id_reporteTecnico
    LEFT JOIN [doc_documento] d ON d.id = t.[id_documento.ot]
    LEFT JOIN [cat_catalogo.actividad] a ON a.id = t.[id_catalogo.actividad];

CREATE VIEW [view_gas_gasto] AS SELECT t.* FROM [gas_gasto] t;
CREATE VIEW [view_gas_detalleGasto] AS SELECT t.* FROM [gas_detalleGasto] t;
CREATE VIEW [view_gas_documento.ot_detalleGasto] AS SELECT t.* FROM [gas_documento.ot_detalleGasto] t;

CREATE VIEW [view_seg_preferencia] AS SELECT t.* FROM [seg_preferencia] t;
CREATE VIEW [view_seg_cargo] AS SELECT t.* FROM [seg_cargo] t;
CREATE VIEW [view_seg_usuario] AS SELECT t.*, c.estecnico AS seg_cargo_estecnico
    FROM [seg_usuario] t LEFT JOIN [seg_cargo] c ON c.id = t.id_cargo;
CREATE VIEW [view_ter_tercero] AS SELECT t.* FROM [ter_tercero] t;
CREATE VIEW [view_ter_contacto] AS SELECT t.* FROM [ter_contacto] t;
CREATE VIEW [view_gen_config] AS SELECT t.* FROM [gen_config] t;
CREATE VIEW [view_gui_campoTexto] AS SELECT t.* FROM [gui_campoTexto] t;
CREATE VIEW [view_gui_textoDefecto] AS SELECT t.*, c.campoTexto_codigo AS gui_campoTexto_campoTexto_codigo,
    c.id_funcionalidad AS gui_campoTexto_id_funcionalidad
    FROM [gui_textoDefecto] t LEFT JOIN [gui_campoTexto] c ON c.id = t.id_campoTexto;
CREATE VIEW [view_rep_reporte] AS SELECT t.* FROM [rep_reporte] t;

-- settings, states and report definitions of company '01' -------------------------------------------
-- documentoparaot / seccionesReporte: comma lists of section codes (samm_logica enu_documentosparaots /
-- enu_config); responsableDatos: the page tests both Contains(CStr(enu_catalogos value)) and a whole entry
-- "actividad", so it holds the numbers and the names; sugeridoReporteDinamico: doc_tipoDocumento ids.
INSERT INTO [gen_config] (eid, modulo, config, valor, descripcion) VALUES
    ('01', 'ots', 'documentoparaot', '1,2,3,4,5,6,7,8,9,10,11,12,13,14,15,16,17,18', 'Secciones del reporte de servicio'),
    ('01', 'ots', 'seccionesReporte', '1,2,3,4,5,6,7,8,9,10,11,12,13,14', 'Secciones que se validan y guardan'),
    ('01', 'ots', 'responsableDatos', '1,2,usuario,actividad', 'Datos que toma el reporte: técnicos y actividades'),
    ('01', 'ots', 'registrosEnCheckList', '50', 'Máximo de registros mostrados en una lista'),
    ('01', 'ots', 'sugeridoReporteDinamico', '2,3,4', 'Tipos de documento para catálogos sugeridos'),
    ('01', 'ots', 'validaRangoHorarioProgramacion', '1', 'Valida cruces de horario de los técnicos'),
    ('01', 'ots', 'seccionVariable', '0', 'Variables: 1 solo principal, 2 solo componentes, otro todos');
INSERT INTO [doc_estadoTipoDocumento] (eid, estadoTipoDocumento, codigo, cierraDocumento) VALUES
    ('01', 'Nuevo', 'NUE', 0),
    ('01', 'En ejecución', 'EJE', 0),
    ('01', 'Cerrado', 'CER', 1),
    ('01', 'Anulado', 'ANU', 1);
INSERT INTO [rep_reporte] (eid, reporte, ruta) VALUES ('01', 'Reporte técnico', 'formatos/reporteTecnico');
