/* Funciones de cliente de interfaces/servicio/reportes/servicio_reporte.aspx.
   Las llama el código del servidor (scripts de inicio y atributos onclick/onchange/onkeypress). */

// Página de la ventana emergente que abre popup_ventanaNuevo (archivos del documento, etc.).
var m_str_rutaVentanaNuevo = '/forms/gen/ventana.aspx';

// Escribe la latitud y la longitud del navegador en los campos ocultos (hdd_oriY, hdd_oriX).
function obtenerCoordenadas(p_str_idLatitud, p_str_idLongitud) {
    if (!navigator.geolocation) {
        return;
    }
    navigator.geolocation.getCurrentPosition(function (p_pos) {
        $('#' + p_str_idLatitud).val(p_pos.coords.latitude);
        $('#' + p_str_idLongitud).val(p_pos.coords.longitude);
    }, function () { });
}

// Filas que vienen de Serializar.Serialize(DataTable): un arreglo JSON de objetos columna: valor.
function f_arr_filas(p_str_datos) {
    var l_obj_datos = p_str_datos;
    if (typeof l_obj_datos === 'string') {
        try {
            l_obj_datos = JSON.parse(l_obj_datos.replace(/[\u0000-\u001f]/g, ' '));
        } catch (e) {
            return [];
        }
    }
    return Array.isArray(l_obj_datos) ? l_obj_datos : [];
}

// Da a la caja p_str_control una lista de sugerencias con la columna p_str_descripcion de las filas.
// Al elegir una, escribe "valor|tabla|descripcion" en el campo oculto p_str_hControl y hace postback
// de ese campo (su TextChanged lo lee: parte 0 = id, parte 2 = texto).
function autocompletarControl(p_str_control, p_str_datos, p_str_tabla, p_str_hControl, p_str_valor, p_str_descripcion) {
    var l_txt = $('#' + p_str_control);
    var l_hdd = $('#' + p_str_hControl);
    if (l_txt.length === 0 || l_hdd.length === 0) {
        return;
    }
    var l_arr_filas = f_arr_filas(p_str_datos);
    var l_str_idLista = p_str_control + '_lista';
    $('#' + l_str_idLista).remove();
    var l_dtl_lista = $('<datalist/>').attr('id', l_str_idLista);
    $.each(l_arr_filas, function (i, p_obj_fila) {
        if (p_obj_fila[p_str_descripcion] !== null && p_obj_fila[p_str_descripcion] !== undefined) {
            $('<option/>').attr('value', String(p_obj_fila[p_str_descripcion])).appendTo(l_dtl_lista);
        }
    });
    l_txt.attr('list', l_str_idLista).attr('autocomplete', 'off').after(l_dtl_lista);

    var l_bol_enviado = false;
    var s_elegir = function () {
        var l_str_texto = $.trim(String(l_txt.val()));
        if (l_bol_enviado || l_str_texto === '') {
            return;
        }
        for (var i = 0; i < l_arr_filas.length; i++) {
            var l_obj_fila = l_arr_filas[i];
            if (String(l_obj_fila[p_str_descripcion]) === l_str_texto) {
                l_bol_enviado = true;
                l_hdd.val(l_obj_fila[p_str_valor] + '|' + p_str_tabla + '|' + l_obj_fila[p_str_descripcion]);
                if (typeof __doPostBack === 'function') {
                    __doPostBack(l_hdd.attr('name'), '');
                } else {
                    l_hdd.closest('form').submit();
                }
                return;
            }
        }
    };
    l_txt.off('.autocompletar');
    // Elegir de la lista llega como "input" sin tipo de tecleo; escribir a mano espera al "change".
    l_txt.on('input.autocompletar', function (p_evt) {
        var l_str_tipo = p_evt.originalEvent ? p_evt.originalEvent.inputType : undefined;
        if (l_str_tipo === undefined || l_str_tipo === 'insertReplacementText') {
            s_elegir();
        }
    });
    l_txt.on('change.autocompletar', s_elegir);
}

// Muestra las secciones en una o dos columnas según rbl_columnas, y guarda la elección en txt_columnasH.
function validarColumnas() {
    var l_str_valor = $('#rbl_columnas input:radio:checked').val() || $('#txt_columnasH').val() || '1';
    $('#txt_columnasH').val(l_str_valor);
    $('#rbl_columnas input:radio[value="' + l_str_valor + '"]').prop('checked', true);
    $('#div_secciones').toggleClass('dos-columnas', l_str_valor === '2');
}

// onkeypress de una caja numérica: deja pasar dígitos, un separador decimal (salvo p_bol_soloEnteros)
// y un signo menos (solo con p_bol_negativos). Las teclas de control pasan siempre.
function pulsaNumero(p_evt, p_str_id, p_bol_negativos, p_bol_soloEnteros, p_str_separador) {
    var l_int_tecla = p_evt.which || p_evt.keyCode;
    if (!l_int_tecla || l_int_tecla < 32) {
        return true;
    }
    var l_str_caracter = String.fromCharCode(l_int_tecla);
    var l_str_texto = String($('#' + p_str_id).val() || '');
    if (/[0-9]/.test(l_str_caracter)) {
        return true;
    }
    if (!p_bol_soloEnteros && l_str_caracter === (p_str_separador || '.') && l_str_texto.indexOf(l_str_caracter) < 0) {
        return true;
    }
    if (p_bol_negativos && l_str_caracter === '-' && l_str_texto.indexOf('-') < 0) {
        return true;
    }
    return false;
}

// onclick de una lista de casillas obligatoria: su validador (p_obj_validador, el elemento o su id)
// se apaga cuando hay alguna casilla marcada y se enciende cuando no hay ninguna.
function ValidateModuleList(p_str_idLista, p_obj_validador) {
    var l_obj_validador = typeof p_obj_validador === 'string' ? document.getElementById(p_obj_validador) : p_obj_validador;
    var l_bol_marcado = $('#' + p_str_idLista).find('input:checkbox:checked').length > 0;
    if (l_obj_validador && typeof ValidatorEnable === 'function') {
        ValidatorEnable(l_obj_validador, !l_bol_marcado);
    }
    return true;
}

function f_dbl_numero(p_str_valor) {
    var l_str_valor = $.trim(String(p_str_valor === null || p_str_valor === undefined ? '' : p_str_valor)).replace(',', '.');
    return l_str_valor === '' ? NaN : Number(l_str_valor);
}

// onchange de una variable: avisa si el valor no es un número entre el mínimo y el máximo del atributo.
// Sin un intervalo (máximo no mayor que el mínimo) solo se exige que sea un número.
function validarIntervaloAtributo(p_str_id, p_str_maximo, p_str_minimo) {
    var l_txt = document.getElementById(p_str_id);
    if (!l_txt) {
        return true;
    }
    var l_str_texto = $.trim(l_txt.value);
    l_txt.style.borderColor = '';
    l_txt.title = '';
    if (l_str_texto === '') {
        return true;
    }
    var l_dbl_valor = f_dbl_numero(l_str_texto);
    var l_dbl_maximo = f_dbl_numero(p_str_maximo);
    var l_dbl_minimo = f_dbl_numero(p_str_minimo);
    var l_str_error = '';
    if (isNaN(l_dbl_valor)) {
        l_str_error = 'El valor debe ser numérico.';
    } else if (!isNaN(l_dbl_maximo) && !isNaN(l_dbl_minimo) && l_dbl_maximo > l_dbl_minimo &&
               (l_dbl_valor > l_dbl_maximo || l_dbl_valor < l_dbl_minimo)) {
        l_str_error = 'El valor está fuera del intervalo (' + p_str_minimo + ' - ' + p_str_maximo + ').';
    }
    if (l_str_error !== '') {
        l_txt.style.borderColor = 'red';
        l_txt.title = l_str_error;
        alert(l_str_error);
        return false;
    }
    return true;
}

// Abre una ventana nueva; p_str_parametros ya trae "&clave=valor..." (por ejemplo "&t=arc&tab=...&id=...").
function popup_ventanaNuevo(p_str_nombre, p_str_campo, p_str_valor, p_str_titulo, p_str_parametros) {
    var l_str_url = m_str_rutaVentanaNuevo + '?nombre=' + encodeURIComponent(p_str_nombre || '');
    if (p_str_campo) { l_str_url += '&campo=' + encodeURIComponent(p_str_campo); }
    if (p_str_valor) { l_str_url += '&valor=' + encodeURIComponent(p_str_valor); }
    if (p_str_titulo) { l_str_url += '&titulo=' + encodeURIComponent(p_str_titulo); }
    l_str_url += (p_str_parametros || '');
    var l_win = window.open(l_str_url, 'ventanaNuevo', 'width=900,height=600,resizable=yes,scrollbars=yes');
    if (l_win) {
        l_win.focus();
    }
    return false;
}

$(function () {
    // Títulos "Textos sugeridos": abren y cierran el panel que nombran en data-panel.
    $(document).on('click', '.defecto-titulo', function () {
        $('#' + $(this).attr('data-panel')).toggle();
    });
    $(document).on('change', '#rbl_columnas input:radio', validarColumnas);
    // El servidor aplica un solo cambio de tiempos por vuelta: cada cambio en la grilla se envía enseguida.
    $(document).on('change', '#grd_tiempos input:text', function () {
        $('#imb_actualizar').click();
    });
    // Listas obligatorias ya marcadas al cargar: su validador empieza apagado.
    $('[onclick*="ValidateModuleList"]').each(function () {
        if ($(this).find('input:checkbox:checked').length > 0) {
            this.onclick();
        }
    });
    validarColumnas();
});
