' Fills the griEquipos grid with campaign equipment for a_int_idRegistro each time the component
' is bound, after the base binding runs.
Partial Class controles_equ_inc_pendientesCampana
    Inherits samm_web.Componente

    Public Overrides Sub s_enlazar(p_id As Integer)
        MyBase.s_enlazar(p_id)

        s_bindEquipos()
    End Sub

    Public Sub s_bindEquipos()
        With griEquipos
            ' The third argument is the current company's value for key "equ_campana".
            .s_enlazar(samm_logica.Equipo.f_dtt_equiposCampana(a_int_idRegistro, True, samm_web.web.f_str_empresaActual("equ_campana"), ""), False)
        End With
    End Sub
End Class
