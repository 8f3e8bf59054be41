Namespace samm_datos

    ''' <summary>
    ''' Entity for "rep_opcionreporte" with the columns opcionreporte, opcionreporte_codigo, defecto
    ''' and id_reporte, each mapped through entidad's typed accessors. The constructors differ only
    ''' in whether an id is passed to the base, and the shared function queries the same table into
    ''' a DataTable.
    ''' </summary>
    <Serializable()>
    Public Class rep_opcionReporte
        Inherits entidad

        Public Sub New(ByVal p_int_usuario As Integer)
            MyBase.New("rep_opcionreporte", p_int_usuario)
        End Sub

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("rep_opcionreporte", p_obj_id, p_int_usuario)
        End Sub

        Public Property a_str_opcionReporte As String
            Get
                Return f_str_valor("opcionreporte")
            End Get
            Set(value As String)
                s_valor("opcionreporte", value)
            End Set
        End Property

        Public Property a_str_opcionReporte_codigo As String
            Get
                Return f_str_valor("opcionreporte_codigo")
            End Get
            Set(value As String)
                s_valor("opcionreporte_codigo", value)
            End Set
        End Property

        ''' <summary>
        ''' The only Boolean column here, so it is read and written with f_bol_valor and s_bol_valor
        ''' rather than the string pair.
        ''' </summary>
        Public Property a_bol_defecto As Boolean
            Get
                Return f_bol_valor("defecto")
            End Get
            Set(value As Boolean)
                s_bol_valor("defecto", value)
            End Set
        End Property

        ''' <summary>
        ''' An Integer, but written through the general s_valor, as a_int_id_reporte in
        ''' rep_indicador is.
        ''' </summary>
        Public Property a_int_id_reporte As Integer
            Get
                Return f_int_valor("id_reporte")
            End Get
            Set(value As Integer)
                s_valor("id_reporte", value)
            End Set
        End Property

        ''' <summary>
        ''' The table name is all lowercase, matching the key passed to the constructors.
        ''' </summary>
        Public Shared Function f_dttrep_opcionReportes(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("rep_opcionreporte", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
