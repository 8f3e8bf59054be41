Namespace samm_datos

    ''' <summary>
    ''' Entity for "gen_remitentecorreo" in which each property maps to one column of that table
    ''' through entidad's typed getters and setters. Strings go through f_str_valor and s_valor, and
    ''' the two flags through f_bol_valor and s_bol_valor. The constructor with an id passes it to
    ''' the base, and the other passes only the table name and user.
    ''' </summary>
    <Serializable()>
    Public Class gen_remitenteCorreo
        Inherits entidad

        Public Sub New(ByVal p_int_usuario As Integer)
            MyBase.New("gen_remitentecorreo", p_int_usuario)
        End Sub

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("gen_remitentecorreo", p_obj_id, p_int_usuario)
        End Sub

        ''' <summary>
        ''' Like the other string properties, this one adds no checks of its own: get and set pass
        ''' straight to the base accessors under the key "credenciales".
        ''' </summary>
        Public Property a_str_credenciales As String
            Get
                Return f_str_valor("credenciales")
            End Get
            Set(value As String)
                s_valor("credenciales", value)
            End Set
        End Property

        ''' <summary>
        ''' The port is kept as a String, so any conversion to a number happens outside this class.
        ''' </summary>
        Public Property a_str_puerto As String
            Get
                Return f_str_valor("puerto")
            End Get
            Set(value As String)
                s_valor("puerto", value)
            End Set
        End Property

        Public Property a_str_remitenteCorreo As String
            Get
                Return f_str_valor("remitentecorreo")
            End Get
            Set(value As String)
                s_valor("remitentecorreo", value)
            End Set
        End Property

        Public Property a_str_servidor As String
            Get
                Return f_str_valor("servidor")
            End Get
            Set(value As String)
                s_valor("servidor", value)
            End Set
        End Property

        Public Property a_str_cuentaCertificado As String
            Get
                Return f_str_valor("cuentacertificado")
            End Get
            Set(value As String)
                s_valor("cuentacertificado", value)
            End Set
        End Property

        Public Property a_str_archivoCertificado As String
            Get
                Return f_str_valor("archivocertificado")
            End Get
            Set(value As String)
                s_valor("archivocertificado", value)
            End Set
        End Property

        ''' <summary>
        ''' Uses the Boolean pair f_bol_valor and s_bol_valor instead of the string accessors, and
        ''' a_bol_esGSuite follows the same pattern.
        ''' </summary>
        Public Property a_bol_certificado As Boolean
            Get
                Return f_bol_valor("certificado")
            End Get
            Set(value As Boolean)
                s_bol_valor("certificado", value)
            End Set
        End Property

        Public Property a_bol_esGSuite As Boolean
            Get
                Return f_bol_valor("esgsuite")
            End Get
            Set(value As Boolean)
                s_bol_valor("esgsuite", value)
            End Set
        End Property

    End Class

End Namespace
