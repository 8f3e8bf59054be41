Partial Public Class controles_equ_inc_pendientesCampana
    Inherits samm_web.Componente
    
    '''<summary>
    '''griEquipos control.
    '''</summary>
    Protected WithEvents griEquipos As Global.samm_controles.controles_grilla
    
    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property
    
    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property
End Class
