-- Tables only the logic layers use (run after capadatos/schema.sql).

-- the toolbar actions (e.g. 'archivos') a role may use on a table (e.g. 'doc_documento_ot'); no row: not allowed
CREATE TABLE [seg_permisoBarra] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_rol INTEGER, tabla TEXT, accion TEXT);
-- failures recorded by a technical report for one of its programmings: one row per failure (cause and
-- effect 0), plus one per cause and one per effect ticked under it (equ_falla ids, 0 in the other)
CREATE TABLE [ort_programacion_falla] (id INTEGER PRIMARY KEY AUTOINCREMENT, eid TEXT, active BIT NOT NULL DEFAULT 1,
    id_programacion INTEGER, id_reporteTecnico INTEGER, [id_documento.ot] INTEGER, id_falla INTEGER,
    id_falla_causa INTEGER NOT NULL DEFAULT 0, id_falla_efecto INTEGER NOT NULL DEFAULT 0);

CREATE VIEW [view_seg_permisoBarra] AS SELECT t.* FROM [seg_permisoBarra] t;
CREATE VIEW [view_ort_programacion_falla] AS SELECT t.* FROM [ort_programacion_falla] t;
