' Utilidades de texto y números.
Public NotInheritable Class Miscelanea

    ''' <summary>Los valores de la columna p_str_campo unidos con el separador, p.ej. "3,7".</summary>
    Public Shared Function f_str_campoToComas(p_dtt As DataTable, p_str_campo As String, Optional p_str_separador As String = ",") As String
        Dim l_lst As New List(Of String)
        For Each l_drw As DataRow In p_dtt.Rows
            l_lst.Add(l_drw(p_str_campo).ToString())
        Next
        Return String.Join(p_str_separador, l_lst)
    End Function

    ''' <summary>El número escrito con punto decimal ("12.5"); 0 cuando el texto no es un número.</summary>
    Public Shared Function f_dbl_stringADouble(p_str_valor As String) As Double
        Dim l_dbl_valor As Double
        If Double.TryParse(p_str_valor, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, l_dbl_valor) Then Return l_dbl_valor
        Return 0
    End Function

End Class
