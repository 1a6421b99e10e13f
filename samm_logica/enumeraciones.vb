' Enumeraciones de la lógica: claves y códigos de gen_config, preferencias, catálogos, tipos de documento y de trazabilidad.

''' <summary>Claves de gen_config (por nombre) y códigos de las secciones listadas en "seccionesReporte" (por valor).</summary>
Public Enum enu_config
    fechahora = 1
    chequeo = 2
    fallas = 3
    tecnico = 4
    actividades = 5
    horometro = 6
    gastos = 7
    canalservicio = 8
    diagnostico = 9
    variables = 10
    encuestas = 11
    programar = 12
    sugeridos = 13
    estadoEquipo = 14
    documentoparaot = 101
    responsableDatos = 102
    seccionesReporte = 103
    validaRangoHorarioProgramacion = 104
End Enum

''' <summary>Códigos de las secciones listadas en "documentoparaot".</summary>
Public Enum enu_documentosparaots
    informacion = 1
    chequeo = 2
    falla = 3
    tecnicos = 4
    tiempo = 5
    variablesTiempo = 6
    estado = 7
    horometro = 8
    gasto = 9
    evaluacion = 10
    compromiso = 11
    recomendacion = 12
    catalogoSug = 13
    canalServicio = 14
    codigo = 15
    comentario = 16
    diagnostico = 17
    tarea = 18
End Enum

''' <summary>Prefijos de las llaves de preferencias del usuario.</summary>
Public Enum enu_preferencias
    grupoUsuario = 1
    doc_documento_evaluacion = 2
    reportesChb_grupo = 3
End Enum

''' <summary>Catálogos que "responsableDatos" nombra.</summary>
Public Enum enu_catalogos
    usuario = 1
    actividad = 2
End Enum

''' <summary>Ids de doc_tipoDocumento.</summary>
Public Enum enu_tipoDocumento
    ot = 1
    cotizacion = 2
    requisicion = 3
    ordenCompra = 4
End Enum

''' <summary>Ids de tipo de trazabilidad de equipos.</summary>
Public Enum enu_tipoTraza
    pruebasFuncionales = 5
End Enum
