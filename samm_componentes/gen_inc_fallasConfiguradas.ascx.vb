' Lists the faults configured for a family: s_enlazar runs the base binding, queries the family
' and fault rows for the given family id, passes their columns through the gen_familia naming
' helper and binds the table to the grid.
Imports capadatos.samm_datos
Imports System.Web.UI.WebControls
Imports samm_logica.Aplicacion
Imports samm_web

Public Class controles_gen_inc_fallasConfiguradas
    Inherits Componente

    Protected WithEvents grd_fallas As Global.System.Web.UI.WebControls.GridView

    Public Overrides Sub s_enlazar(ByVal p_int_idRegistro As Integer)
        Dim l_dtt_fallas As DataTable

        MyBase.s_enlazar(p_int_idRegistro)

        ' The current company is passed as a filter only when gen_familia is a multi-company
        ' table; otherwise an empty string goes in its place.
        l_dtt_fallas = equ_familia_falla.f_dttequ_familia_fallas("id_familia=" & p_int_idRegistro, "equ_falla_falla, equ_falla_falla_codigo, equ_falla_procedimiento", "equ_falla_falla, equ_falla_falla_codigo, equ_falla_procedimiento", IIf(f_bol_tablaMultiempresa("gen_familia"), web.f_str_empresaActual, ""))
        web.f_colV_nombreColumnas(l_dtt_fallas.Columns, "gen_familia")

        grd_fallas.DataSource = l_dtt_fallas
        grd_fallas.DataBind()
    End Sub
End Class
