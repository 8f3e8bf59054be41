Namespace samm_datos

    ''' <summary>
    ''' Entity for "rep_indicador". The constructors bind the table and user, with or without an id,
    ''' and six properties each read and write one column through entidad. Five are strings, and
    ''' a_int_id_reporte is an Integer read by f_int_valor and written by the general s_valor.
    ''' Unlike rep_opcionReporte, it has no shared query.
    ''' </summary>
    <Serializable()>
    Public Class rep_indicador
        Inherits entidad

        ''' <summary>
        ''' No id is passed here, unlike the overload below.
        ''' </summary>
        Public Sub New(ByVal p_int_usuario As Integer)
            MyBase.New("rep_indicador", p_int_usuario)
        End Sub

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("rep_indicador", p_obj_id, p_int_usuario)
        End Sub

        Public Property a_str_indicador As String
            Get
                Return f_str_valor("indicador")
            End Get
            Set(value As String)
                s_valor("indicador", value)
            End Set
        End Property

        ''' <summary>
        ''' Maps the separate column "indicador_codigo", so in this class setting it leaves
        ''' a_str_indicador untouched, and the reverse holds as well.
        ''' </summary>
        Public Property a_str_indicador_codigo As String
            Get
                Return f_str_valor("indicador_codigo")
            End Get
            Set(value As String)
                s_valor("indicador_codigo", value)
            End Set
        End Property

        Public Property a_str_titulo As String
            Get
                Return f_str_valor("titulo")
            End Get
            Set(value As String)
                s_valor("titulo", value)
            End Set
        End Property

        Public Property a_str_descripcion As String
            Get
                Return f_str_valor("descripcion")
            End Get
            Set(value As String)
                s_valor("descripcion", value)
            End Set
        End Property

        Public Property a_str_cabecera As String
            Get
                Return f_str_valor("cabecera")
            End Get
            Set(value As String)
                s_valor("cabecera", value)
            End Set
        End Property

        ''' <summary>
        ''' Both this class and rep_opcionReporte store an id_reporte column under the same key.
        ''' </summary>
        Public Property a_int_id_reporte As Integer
            Get
                Return f_int_valor("id_reporte")
            End Get
            Set(value As Integer)
                s_valor("id_reporte", value)
            End Set
        End Property

    End Class

End Namespace
