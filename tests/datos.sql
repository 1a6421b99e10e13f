-- Sample data of company '01' (after capadatos/schema.sql and samm_logica/schema.sql): users, work order 1
-- with its equipment, activities, checklists, variables, failures, expenses, survey, tasks and today's visit.
-- Ids are given where other rows or the tests refer to them.

-- users: tecnico1 (signed in by Web.config) and tecnico2 share group 1; contratista1 is a contact of provider 1
INSERT INTO [seg_cargo] (id, eid, cargo, estecnico) VALUES (1, '01', 'Técnico de campo', 1), (2, '01', 'Técnico contratista', 1);
INSERT INTO [seg_usuario] (id, eid, usuario, nombre, id_grupo, id_cargo, id_rol, habilitado) VALUES
    (1, '01', 'tecnico1', 'Carlos Pérez', 1, 1, 1, 1),
    (2, '01', 'tecnico2', 'Ana Gómez', 1, 1, 1, 1),
    (3, '01', 'contratista1', 'Luis Contreras', 2, 2, 2, 1);
INSERT INTO [ter_tercero] (id, eid, tercero, esProveedor) VALUES (1, '01', 'Servicios Técnicos del Norte', 1), (2, '01', 'Industrias Alfa', 0);
INSERT INTO [ter_contacto] (id, eid, contacto, id_tercero, id_usuario) VALUES (1, '01', 'Luis Contreras', 1, 3);
INSERT INTO [seg_permisoBarra] (eid, id_rol, tabla, accion) VALUES ('01', 1, 'doc_documento_ot', 'archivos');
-- tecnico1 ticked "technicians of my group" on this page before: the technician list shows group 1
INSERT INTO [seg_preferencia] (eid, id_usuario, llave, valor) VALUES ('01', 1, 'grupoUsuario_servicio_reporte', 'True,');

-- document types (2-4: suggestions), the order's subtype and states (schema: 1 NUE)
INSERT INTO [doc_tipoDocumento] (id, eid, tipoDocumento) VALUES
    (1, '01', 'Orden de trabajo'), (2, '01', 'Cotización'), (3, '01', 'Requisición'), (4, '01', 'Orden de compra');
INSERT INTO [doc_subtipoDocumento] (id, eid, subtipoDocumento, id_tipoDocumento, cantidadAuxiliar) VALUES (1, '01', 'Mantenimiento preventivo', 1, 0);

-- catalogs: types, subtypes, items
INSERT INTO [cat_tipoCatalogo] (id, eid, tipoCatalogo) VALUES
    (1, '01', 'Repuestos'), (2, '01', 'Herramientas'), (3, '01', 'Actividades'), (4, '01', 'Equipos'), (5, '01', 'Servicios'), (6, '01', 'Gastos');
INSERT INTO [cat_subtipoCatalogo] (id, eid, subtipoCatalogo, id_tipoCatalogo) VALUES
    (1, '01', 'Preventivo', 3), (2, '01', 'Correctivo', 3), (3, '01', 'Compresores', 4),
    (4, '01', 'Viáticos', 6), (5, '01', 'Materiales', 6), (6, '01', 'Filtros', 1);
INSERT INTO [cat_catalogo] (id, eid, catalogo, codigoInventario, codigo, id_subtipoCatalogo) VALUES
    (1, '01', 'Inspección general', 'ACT-001', NULL, 1),
    (2, '01', 'Cambio de aceite', 'ACT-002', NULL, 1),
    (3, '01', 'Reparación de válvula', 'ACT-003', NULL, 2),
    (4, '01', 'Visita fija', 'ACT-VF', 'SAMMVF', 1),
    (10, '01', 'Compresor de tornillo', 'EQ-CT', NULL, 3),
    (11, '01', 'Motor eléctrico', 'EQ-ME', NULL, 3),
    (20, '01', 'Alimentación', 'GAS-001', NULL, 4),
    (21, '01', 'Hospedaje', 'GAS-002', NULL, 4),
    (22, '01', 'Cinta aislante', 'GAS-003', NULL, 5),
    (30, '01', 'Filtro de aire', 'REP-001', NULL, 6),
    (31, '01', 'Filtro de aceite', 'REP-002', NULL, 6);
INSERT INTO [cat_catalogo.actividad] (id, eid, [catalogo.actividad], duracionEstimada) VALUES
    (1, '01', 'Inspección general', 1), (2, '01', 'Cambio de aceite', 0.5), (3, '01', 'Reparación de válvula', 2), (4, '01', 'Visita fija', 1);
INSERT INTO [cat_catalogo.equipo] (id, eid, [catalogo.equipo], manejaHorometro) VALUES (10, '01', 'Compresor de tornillo', 1), (11, '01', 'Motor eléctrico', 0);
INSERT INTO [cat_catalogo.otro] (id, eid, [catalogo.otro], costo, periodoalquiler) VALUES
    (20, '01', 'Alimentación', 25000, 0), (21, '01', 'Hospedaje', 80000, NULL), (22, '01', 'Cinta aislante', 4500, 0);
INSERT INTO [cat_catalogo.tempario] (id, eid, [catalogo.tempario]) VALUES (1, '01', 'Preventivo compresor: 2 h');

-- equipment 1 (catalog 10, hour meter) with components 2 and 3; states
INSERT INTO [equ_estadoEquipo] (id, eid, estadoEquipo, active) VALUES
    (1, '01', 'Operativo', 1), (2, '01', 'En mantenimiento', 1), (3, '01', 'Fuera de servicio', 1), (4, '01', 'Dado de baja', 0);
INSERT INTO [equ_equipo] (id, eid, equipo, id_equipo, [id_catalogo.equipo], id_estadoEquipo, id_tercero, id_tercero_servicio, id_sucursal, horometroActual, ultimaLectura_fh) VALUES
    (1, '01', 'Compresor C-100', 0, 10, 1, 2, 1, 1, 1250, datetime('now', 'localtime', '-7 days')),
    (2, '01', 'Motor M-1', 1, 11, 1, 2, 1, 1, NULL, NULL),
    (3, '01', 'Tablero eléctrico', 1, 11, 1, 2, 1, 1, NULL, NULL);

-- work order 1: OT-1001, new, assigned to tecnico1, provider 1
INSERT INTO [doc_documento] (id, eid, prefijo, documento_numero, documento, id_subtipoDocumento, id_usuario_asignado, id_estadoTipoDocumento) VALUES
    (1, '01', 'OT', 1001, 'Mantenimiento preventivo del compresor C-100 y revisión de la fuga de aire en la descarga', 1, 1, 1);
INSERT INTO [doc_documento.ot] (id, eid, id_equipo, id_tercero_proveedor, diagnosticoInicial) VALUES
    (1, '01', 1, 1, 'Ruido anormal y pérdida de presión');
INSERT INTO [doc_itemDocumento] (eid, id_documento, itemDocumento, id_itemDocumento_superior, id_catalogo, cantidadPlaneado, cantidadEjecutado) VALUES
    ('01', 1, 'Inspección general', 0, 1, 1, 0), ('01', 1, 'Cambio de aceite', 0, 2, 0.5, 0), ('01', 1, 'Reparación de válvula', 0, 3, 2, 0);
INSERT INTO [doc_tarea] (eid, id_documento, tarea, porcentajeAvance) VALUES ('01', 1, 'Limpiar filtros', 0), ('01', 1, 'Ajustar correas', 50);
INSERT INTO [doc_documento_catalogo.tempario] (eid, id_documento, [id_catalogo.tempario]) VALUES ('01', 1, 1);

-- checklists 1 and 2 of catalog 10; checklist 1 holds one attribute of each type 1-6, 9, 10
INSERT INTO [cat_seccionAtributo] (id, eid, seccionAtributo, orden) VALUES (1, '01', 'Datos generales', 1), (2, '01', 'Mediciones', 2);
INSERT INTO [cat_atributo] (id, eid, atributo, id_tipoAtributo, id_seccionAtributo, esVariable, esObligatorio, valormaximo, valorminimo, valorDefecto, orden) VALUES
    (1, '01', 'Observación visual', 1, 1, 0, 0, NULL, NULL, '', 1),
    (2, '01', 'Presión de descarga (psi)', 2, 2, 0, 1, NULL, NULL, '', 1),
    (3, '01', 'Fecha de la última revisión', 3, 1, 0, 0, NULL, NULL, '', 2),
    (4, '01', 'Estado de las correas', 4, 1, 0, 0, NULL, NULL, '', 3),
    (5, '01', 'Elementos revisados', 5, 1, 0, 0, NULL, NULL, '4,5', 4),
    (6, '01', 'Comentarios', 6, 1, 0, 0, NULL, NULL, '', 5),
    (7, '01', 'Nivel de aceite', 9, 2, 0, 0, NULL, NULL, '', 2),
    (8, '01', 'Ruido', 10, 2, 0, 0, NULL, NULL, '', 3),
    (9, '01', 'Temperatura (°C)', 2, 2, 1, 1, 90, 20, '', 4),
    (10, '01', 'Presión de trabajo (psi)', 2, 2, 1, 0, 150, 80, '', 5),
    (11, '01', 'Corriente (A)', 2, 2, 1, 0, 40, 5, '', 6);
INSERT INTO [equ_opcionAtributo] (id, eid, id_atributo, opcionAtributo, orden) VALUES
    (1, '01', 4, 'Bueno', 1), (2, '01', 4, 'Regular', 2), (3, '01', 4, 'Malo', 3),
    (4, '01', 5, 'Filtro', 1), (5, '01', 5, 'Correas', 2), (6, '01', 5, 'Mangueras', 3),
    (7, '01', 7, 'Alto', 1), (8, '01', 7, 'Normal', 2), (9, '01', 7, 'Bajo', 3),
    (10, '01', 8, 'Normal', 1), (11, '01', 8, 'Anormal', 2);
INSERT INTO [cat_pruebaCheckList] (id, eid, pruebaCheckList) VALUES (1, '01', 'Inspección de compresor'), (2, '01', 'Prueba de arranque');
INSERT INTO [cat_catalogo.equipo_pruebaCheckList] (eid, [id_catalogo.equipo], id_pruebaCheckList) VALUES ('01', 10, 1), ('01', 10, 2);
INSERT INTO [cat_pruebaCheckList_atributo] (eid, id_pruebaCheckList, id_atributo, pruebaCheckList_atributo, obligatorio, orden) VALUES
    ('01', 1, 1, '', 0, 1), ('01', 1, 2, '', 1, 2), ('01', 1, 3, '', 0, 3), ('01', 1, 4, '1', 0, 4),
    ('01', 1, 5, '', 0, 5), ('01', 1, 6, '', 0, 6), ('01', 1, 7, '8', 0, 7), ('01', 1, 8, '10', 0, 8),
    ('01', 2, 2, '', 1, 1), ('01', 2, 6, '', 0, 2);

-- variables: last readings of 9 and 10 on equipment 1 and of 11 on component 2
INSERT INTO [equ_equipoAtributo] (eid, id_equipo, id_atributo, equipoAtributo, fecha_ff) VALUES
    ('01', 1, 9, '65', datetime('now', 'localtime', '-7 days')),
    ('01', 1, 10, '110', datetime('now', 'localtime', '-7 days')),
    ('01', 2, 11, '18', datetime('now', 'localtime', '-7 days'));

-- failures of catalog 10 with causes and effects
INSERT INTO [equ_falla] (id, eid, falla) VALUES
    (1, '01', 'Sobrecalentamiento'), (2, '01', 'Fuga de aire'), (3, '01', 'Filtro obstruido'),
    (4, '01', 'Falta de lubricación'), (5, '01', 'Parada del equipo'), (6, '01', 'Baja presión');
INSERT INTO [equ_analisisFalla] (eid, [id_catalogo.equipo], id_falla, id_falla_causa, id_falla_efecto) VALUES
    ('01', 10, 1, 3, 0), ('01', 10, 1, 4, 0), ('01', 10, 1, 0, 5), ('01', 10, 2, 0, 6);

-- survey of the order's subtype
INSERT INTO [doc_evaluacion] (id, eid, evaluacion, id_subTipodocumento) VALUES (1, '01', 'Satisfacción del cliente', 1);
INSERT INTO [doc_pregunta] (id, eid, id_evaluacion, pregunta, orden) VALUES
    (1, '01', 1, '¿El técnico llegó a tiempo?', 1), (2, '01', 1, '¿Cómo califica el servicio?', 2);
INSERT INTO [doc_opcionRespuesta] (eid, id_pregunta, opcionRespuesta, orden) VALUES
    ('01', 1, 'Sí', 1), ('01', 1, 'No', 2), ('01', 2, 'Bueno', 1), ('01', 2, 'Regular', 2), ('01', 2, 'Malo', 3);

-- service channels and suggested texts (functionality 314)
INSERT INTO [ort_canalAtencion] (id, eid, canalAtencion) VALUES (1, '01', 'Presencial'), (2, '01', 'Telefónico'), (3, '01', 'Remoto');
INSERT INTO [gui_campoTexto] (id, eid, campoTexto_codigo, id_funcionalidad) VALUES
    (1, '01', 'txt_trabajos', 314), (2, '01', 'txt_compromisos', 314), (3, '01', 'txt_recomendaciones', 314);
INSERT INTO [gui_textoDefecto] (eid, id_campoTexto, textoDefecto, texto) VALUES
    ('01', 1, 'Mantenimiento preventivo', 'Se realizó el mantenimiento preventivo según el plan.'),
    ('01', 1, 'Inspección', 'Se inspeccionó el equipo sin novedades.'),
    ('01', 2, 'Volver en 30 días', 'Se acuerda una nueva visita en 30 días.'),
    ('01', 3, 'Cambiar filtros', 'Se recomienda cambiar los filtros en la próxima visita.');

-- today's visit (type 3) of order 1 for tecnico1, 00:30 to 02:30
INSERT INTO [ort_programacion] (id, eid, programacion, comentario, id_tipoProgramacion, [id_documento.ot], id_usuario, desde_fh, hasta_fh, duracion) VALUES
    (1, '01', 'Visita preventiva', 'Revisar el compresor C-100', 3, 1, 1,
     datetime(date('now', 'localtime'), '+30 minutes'), datetime(date('now', 'localtime'), '+150 minutes'), 2);

-- who may report
-- OT-1200: order 1 closed; OT-1201: provider 1200 on equipment 1200 (serviced by 1200); OT-1202: provider
-- 1200 on equipment 1 (serviced by provider 1); an inactive channel. Company '12' lists only the sections
-- information, checklist and service channel, with its own channels; tecnico12 signs in there.
INSERT INTO [ter_tercero] (id, eid, tercero, esProveedor) VALUES (1200, '01', 'Mantenimientos del Sur', 1);
INSERT INTO [equ_equipo] (id, eid, equipo, id_equipo, [id_catalogo.equipo], id_estadoEquipo, id_tercero, id_tercero_servicio, id_sucursal) VALUES
    (1200, '01', 'Motor M-1200', 0, 11, 1, 2, 1200, 1);
INSERT INTO [doc_documento] (id, eid, prefijo, documento_numero, documento, id_subtipoDocumento, id_usuario_asignado, id_estadoTipoDocumento) VALUES
    (1200, '01', 'OT', 1200, 'Orden cerrada del compresor C-100', 1, 1, (SELECT id FROM [doc_estadoTipoDocumento] WHERE eid = '01' AND codigo = 'CER')),
    (1201, '01', 'OT', 1201, 'Revisión del motor M-1200', 1, 1, (SELECT id FROM [doc_estadoTipoDocumento] WHERE eid = '01' AND codigo = 'NUE')),
    (1202, '01', 'OT', 1202, 'Revisión del compresor C-100 por otro proveedor', 1, 1, (SELECT id FROM [doc_estadoTipoDocumento] WHERE eid = '01' AND codigo = 'NUE')),
    (1203, '12', 'OT', 1203, 'Orden de la empresa 12', 1, 1200, 1);
INSERT INTO [doc_documento.ot] (id, eid, id_equipo, id_tercero_proveedor, diagnosticoInicial) VALUES
    (1200, '01', 1, 1, ''), (1201, '01', 1200, 1200, ''), (1202, '01', 1, 1200, ''), (1203, '12', 1, 0, '');
INSERT INTO [doc_itemDocumento] (eid, id_documento, itemDocumento, id_itemDocumento_superior, id_catalogo, cantidadPlaneado, cantidadEjecutado) VALUES
    ('01', 1200, 'Inspección general', 0, 1, 1, 0);
INSERT INTO [ort_canalAtencion] (id, eid, canalAtencion, active) VALUES
    (1200, '01', 'Fax', 0), (1201, '12', 'Visita técnica', 1), (1202, '12', 'Correo', 0);
INSERT INTO [seg_usuario] (id, eid, usuario, nombre, id_grupo, id_cargo, id_rol, habilitado) VALUES
    (1200, '12', 'tecnico12', 'Marta Ruiz', 1200, 1, 1200, 1);
INSERT INTO [gen_config] (eid, modulo, config, valor, descripcion) VALUES
    ('12', 'ots', 'documentoparaot', '1,2,14', 'Secciones del reporte de servicio'),
    ('12', 'ots', 'registrosEnCheckList', '50', 'Máximo de registros mostrados en una lista');
INSERT INTO [cat_pruebaCheckList] (id, eid, pruebaCheckList) VALUES (1200, '12', 'Lista de la empresa 12');
-- technicians and schedules
-- contratista2: group 2 like contratista1 but no contact of provider 1 (a contractor sees only its own)
INSERT INTO [seg_usuario] (id, eid, usuario, nombre, id_grupo, id_cargo, id_rol, habilitado) VALUES
    (500, '01', 'contratista2', 'Marta Ríos', 2, 2, 2, 1);
-- order 1: a type 3 visit of tecnico2 on 15/01/2030 planning activity 2, with activity 3 in its child row
INSERT INTO [ort_programacion] (id, eid, programacion, comentario, id_tipoProgramacion, [id_documento.ot], id_usuario, desde_fh, hasta_fh, duracion, id_programacion, [id_catalogo.actividad]) VALUES
    (500, '01', 'Visita correctiva', 'Cambiar el aceite y la válvula', 3, 1, 2, '2030-01-15 08:00:00', '2030-01-15 10:00:00', 2, NULL, 2),
    (501, '01', 'Visita correctiva', '', NULL, 1, NULL, NULL, NULL, 2, 500, 3);
-- order 500: nobody assigned and nobody scheduled (the report lists the signed-in user)
INSERT INTO [doc_documento] (id, eid, prefijo, documento_numero, documento, id_subtipoDocumento, id_usuario_asignado, id_estadoTipoDocumento) VALUES
    (500, '01', 'OT', 1500, 'Revisión del motor M-1', 1, 0, 1);
INSERT INTO [doc_documento.ot] (id, eid, id_equipo, id_tercero_proveedor, diagnosticoInicial) VALUES (500, '01', 2, 0, '');
-- UPDATE of schema.sql's documentoparaot: times (5) before technicians (4), so a report opened with
-- ?prog=N ticks the schedule's activities in the activity grid already loaded
UPDATE [gen_config] SET valor = '1,2,3,5,4,6,7,8,9,10,11,12,13,14,15,16,17,18' WHERE eid = '01' AND config = 'documentoparaot';
-- survey and suggested catalogs
-- survey 1000 of the order's subtype, answered on order 1: its questions go by orden (1002 first), 1001 and
-- option 1002 are inactive
INSERT INTO [doc_evaluacion] (id, eid, evaluacion, id_subTipodocumento) VALUES (1000, '01', 'Seguridad en sitio', 1);
INSERT INTO [doc_pregunta] (id, eid, id_evaluacion, pregunta, orden, activa) VALUES
    (1000, '01', 1000, '¿Usó el equipo de protección?', 2, 1), (1001, '01', 1000, '¿Firmó el permiso anterior?', 1, 0),
    (1002, '01', 1000, '¿Señalizó el área?', 1, 1);
INSERT INTO [doc_opcionRespuesta] (id, eid, id_pregunta, opcionRespuesta, orden, activa) VALUES
    (1000, '01', 1000, 'Sí', 1, 1), (1001, '01', 1000, 'No', 2, 1), (1002, '01', 1000, 'En parte', 3, 0),
    (1003, '01', 1002, 'Sí', 1, 1), (1004, '01', 1002, 'No', 2, 1);
INSERT INTO [doc_documento_evaluacion] (id, eid, id_documento, id_evaluacion, personaEncuestada, fechaEncuesta_ff, observaciones) VALUES
    (1000, '01', 1, 1000, 'Jorge Ruiz', datetime('now', 'localtime', '-7 days'), 'Faltan guantes');
INSERT INTO [doc_documento_opcionRespuesta] (id, eid, id_documento, id_pregunta, id_opcionRespuesta) VALUES (1000, '01', 1, 1000, 1001);
-- catalog type 2: more catalogs (51) than registrosEnCheckList (50), so they are searched, not ticked
INSERT INTO [cat_subtipoCatalogo] (id, eid, subtipoCatalogo, id_tipoCatalogo) VALUES (1000, '01', 'Herramientas de mano', 2);
WITH RECURSIVE n(i) AS (SELECT 1000 UNION ALL SELECT i + 1 FROM n WHERE i < 1050)
INSERT INTO [cat_catalogo] (id, eid, catalogo, codigoInventario, id_subtipoCatalogo) SELECT i, '01', 'Llave ' || (i - 999), 'HER-' || i, 1000 FROM n;
-- failures and expenses
-- a failure of another catalog (not listed for order 1), a rental expense item (never listed) and the last expense, number 41
INSERT INTO [equ_falla] (id, eid, falla) VALUES (900, '01', 'Vibración excesiva');
INSERT INTO [equ_analisisFalla] (id, eid, [id_catalogo.equipo], id_falla, id_falla_causa, id_falla_efecto) VALUES (900, '01', 11, 900, 0, 0);
INSERT INTO [cat_catalogo] (id, eid, catalogo, codigoInventario, codigo, id_subtipoCatalogo) VALUES (900, '01', 'Alquiler de andamio', 'GAS-900', NULL, 5);
INSERT INTO [cat_catalogo.otro] (id, eid, [catalogo.otro], costo, periodoalquiler) VALUES (900, '01', 'Alquiler de andamio', 150000, 1);
INSERT INTO [gas_gasto] (id, eid, gasto, concepto, numero, fecha_ff, id_tipogasto, id_estadoTipoDocumento, id_usuario_solicitante) VALUES
    (900, '01', 'OT-1000', 'Viáticos de la visita anterior', 41, datetime('now', 'localtime', '-30 days'), 2, 1, 1);
-- equipment components
-- order 800 (OT-1800): pump 800 (catalog 11, no hour meter) with component 801, which has component 802
INSERT INTO [equ_equipo] (id, eid, equipo, id_equipo, [id_catalogo.equipo], id_estadoEquipo, id_tercero, id_tercero_servicio, id_sucursal) VALUES
    (800, '01', 'Bomba B-800', 0, 11, 1, 2, 1, 1),
    (801, '01', 'Motor de la bomba', 800, 11, 1, 2, 1, 1),
    (802, '01', 'Rodamiento del motor', 801, 11, 1, 2, 1, 1);
INSERT INTO [doc_documento] (id, eid, prefijo, documento_numero, documento, id_subtipoDocumento, id_usuario_asignado, id_estadoTipoDocumento) VALUES
    (800, '01', 'OT', 1800, 'Revisión de la bomba B-800', 1, 1, 1);
INSERT INTO [doc_documento.ot] (id, eid, id_equipo, id_tercero_proveedor, diagnosticoInicial) VALUES (800, '01', 800, 1, 'Vibración en el motor');
-- activities
-- work order 600 (OT-1600): 50 lubrication points, more than registrosEnCheckList (50) rows once its category
-- header is added, so only the search box shows; retired from the catalog (active 0) so the show-all list stays short.
-- work order 601 (OT-1601): no activities.
INSERT INTO [cat_catalogo] (id, eid, catalogo, codigoInventario, codigo, id_subtipoCatalogo)
    WITH RECURSIVE n(i) AS (SELECT 600 UNION ALL SELECT i + 1 FROM n WHERE i < 649)
    SELECT i, '01', 'Lubricar punto ' || (i - 599), 'LUB-' || (i - 599), NULL, 1 FROM n;
INSERT INTO [cat_catalogo.actividad] (id, eid, [catalogo.actividad], duracionEstimada, active)
    SELECT id, '01', catalogo, 0.1, 0 FROM [cat_catalogo] WHERE id BETWEEN 600 AND 649;
INSERT INTO [doc_documento] (id, eid, prefijo, documento_numero, documento, id_subtipoDocumento, id_usuario_asignado, id_estadoTipoDocumento) VALUES
    (600, '01', 'OT', 1600, 'Lubricación general de la línea de compresores', 1, 1, 1),
    (601, '01', 'OT', 1601, 'Visita de diagnóstico sin actividades planeadas', 1, 1, 1);
INSERT INTO [doc_documento.ot] (id, eid, id_equipo, id_tercero_proveedor, diagnosticoInicial) VALUES
    (600, '01', 1, 1, ''), (601, '01', 1, 1, '');
INSERT INTO [doc_itemDocumento] (id, eid, id_documento, itemDocumento, id_itemDocumento_superior, id_catalogo, cantidadPlaneado, cantidadEjecutado)
    SELECT id, '01', 600, catalogo, 0, id, 0.1, 0 FROM [cat_catalogo] WHERE id BETWEEN 600 AND 649;
-- checklists
-- checklists offered: order 700 (OT-1700) on equipment 700 of catalog 11, which defines no checklist, so every
-- active list is offered (700 is inactive); order 701 (OT-1701) has list 2 attached; order 702 (OT-1702) has list 1
-- attached with values stored; company '07' (tecnico700, order 703) has no checklist at all
INSERT INTO [cat_pruebaCheckList] (id, eid, active, pruebaCheckList) VALUES (700, '01', 0, 'Lista retirada');
INSERT INTO [equ_equipo] (id, eid, equipo, id_equipo, [id_catalogo.equipo], id_estadoEquipo, id_tercero, id_tercero_servicio, id_sucursal, horometroActual, ultimaLectura_fh) VALUES
    (700, '01', 'Motor M-700', 0, 11, 1, 2, 1, 1, NULL, NULL),
    (701, '01', 'Compresor C-701', 0, 10, 1, 2, 1, 1, 500, datetime('now', 'localtime', '-7 days')),
    (702, '07', 'Bomba B-702', 0, 11, 1, NULL, NULL, 1, NULL, NULL);
INSERT INTO [doc_documento] (id, eid, prefijo, documento_numero, documento, id_subtipoDocumento, id_usuario_asignado, id_estadoTipoDocumento) VALUES
    (700, '01', 'OT', 1700, 'Revisión del motor M-700', 1, 1, 1),
    (701, '01', 'OT', 1701, 'Prueba de arranque del compresor C-701', 1, 1, 1),
    (702, '01', 'OT', 1702, 'Inspección del compresor C-701', 1, 1, 1),
    (703, '07', 'OT', 1703, 'Revisión de la bomba B-702', 1, 700, 1);
INSERT INTO [doc_documento.ot] (id, eid, id_equipo, id_tercero_proveedor, diagnosticoInicial) VALUES
    (700, '01', 700, 1, ''), (701, '01', 701, 1, ''), (702, '01', 701, 1, ''), (703, '07', 702, 0, '');
INSERT INTO [doc_documento.ot_pruebaCheckList] (id, eid, [id_documento.ot], id_pruebaCheckList) VALUES (700, '01', 701, 2), (701, '01', 702, 1);
INSERT INTO [equ_equipoAtributo] (id, eid, id_equipo, id_atributo, id_opcionAtributo, equipoAtributo, fecha_ff, [id_documento.ot], id_reporteTecnico, id_pruebaCheckList) VALUES
    (700, '01', 701, 1, 0, 'Limpio', datetime('now', 'localtime', '-2 days'), 702, 0, 1),
    (701, '01', 701, 4, 3, 'Rotas', datetime('now', 'localtime', '-2 days'), 702, 0, 1),
    (702, '01', 701, 5, 6, '', datetime('now', 'localtime', '-2 days'), 702, 0, 1),
    (703, '01', 701, 2, 0, '88', datetime('now', 'localtime', '-2 days'), 702, 0, 1);
INSERT INTO [seg_usuario] (id, eid, usuario, nombre, id_grupo, id_cargo, id_rol, habilitado) VALUES (700, '07', 'tecnico700', 'Pedro Ruiz', 700, 1, 1, 1);
INSERT INTO [gen_config] (eid, modulo, config, valor, descripcion) VALUES
    ('07', 'ots', 'documentoparaot', '1,2', 'Secciones del reporte de servicio'),
    ('07', 'ots', 'registrosEnCheckList', '50', 'Máximo de registros mostrados en una lista');
-- saving the report
-- order 1100 (OT-1100) of equipment 1 for tecnico1; its subtype 1100 records auxiliary quantities
INSERT INTO [doc_subtipoDocumento] (id, eid, subtipoDocumento, id_tipoDocumento, cantidadAuxiliar) VALUES (1100, '01', 'Mantenimiento por cantidades', 1, 1);
INSERT INTO [doc_documento] (id, eid, prefijo, documento_numero, documento, id_subtipoDocumento, id_usuario_asignado, id_estadoTipoDocumento) VALUES
    (1100, '01', 'OT', 1100, 'Cambio de aceite del compresor C-100', 1100, 1, 1);
INSERT INTO [doc_documento.ot] (id, eid, id_equipo, id_tercero_proveedor, diagnosticoInicial) VALUES (1100, '01', 1, 1, 'Aceite degradado');
INSERT INTO [doc_itemDocumento] (id, eid, id_documento, itemDocumento, id_itemDocumento_superior, id_catalogo, cantidadPlaneado, cantidadEjecutado) VALUES
    (1100, '01', 1100, 'Cambio de aceite', 0, 2, 1, 0);
-- an earlier report of tecnico1 on order 1100, 10/03/2025 14:00 to 16:00
INSERT INTO [ort_reporteTecnico] (id, eid, trabajos, fecha_fh, duracion, id_usuario) VALUES (1100, '01', 'Revisión del compresor', '2025-03-10 14:00:00', 2, 1);
INSERT INTO [ort_programacion] (id, eid, programacion, comentario, id_tipoProgramacion, [id_documento.ot], id_usuario, desde_fh, hasta_fh, duracion, id_reporteTecnico) VALUES
    (1100, '01', 'Reporte técnico', '', 6, 1100, 1, '2025-03-10 14:00:00', '2025-03-10 16:00:00', 2, 1100);
