Namespace samm_datos

    ''' <summary>
    ''' Links a work order to a checklist test. It can be built empty and inserted, or loaded by id
    ''' and updated.
    ''' </summary>
    <Serializable()>
    Public Class doc_documento_ot_pruebaCheckList
        Inherits entidad

        ''' <summary>
        ''' New empty row with only active=1 set; the links must be assigned before f_strInsertar,
        ''' or those columns are left out of the insert.
        ''' </summary>
        Public Sub New(ByVal p_int_usuario As Integer)
            MyBase.New("doc_documento.ot_pruebachecklist", p_int_usuario)
        End Sub

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("doc_documento.ot_pruebachecklist", p_obj_id, p_int_usuario)
        End Sub

        ''' <summary>
        ''' The column name "id_documento.ot" is quoted in the insert and update SQL, so the dot is
        ''' part of the column name.
        ''' </summary>
        Public Property a_int_id_documento_ot As Integer
            Get
                Return f_int_valor("id_documento.ot")
            End Get
            Set(value As Integer)
                ' Only changes the in-memory value; nothing reaches the database until
                ' f_strInsertar or f_strActualizar runs.
                s_valor("id_documento.ot", value)
            End Set
        End Property

        Public Property a_int_id_pruebaCheckList As Integer
            Get
                Return f_int_valor("id_pruebachecklist")
            End Get
            Set(value As Integer)
                ' Setting 0 stores 0, not null, and writes it as 0.
                s_valor("id_pruebachecklist", value)
            End Set
        End Property

        ''' <summary>
        ''' The where text is joined into the SQL as written, and only the company value is sent as
        ''' a parameter.
        ''' </summary>
        Public Shared Function f_dttdoc_documento_ot_pruebaCheckListes(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("v_doc_documento.ot_pruebachecklist", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

        ''' <summary>
        ''' Public overload that fixes the table name for the protected base method. Bad id or flag
        ''' values fail on conversion inside the base's Try, so they come back as the message.
        ''' </summary>
        Public Shared Overloads Function f_strActivarXID(ByVal p_obj_id As Object, ByVal p_obj_activo As Object, ByVal p_int_usuario As Integer, ByVal p_obj_transaccion As Object) As String
            Return f_strActivarXID("doc_documento.ot_pruebachecklist", p_obj_id, p_obj_activo, p_int_usuario, p_obj_transaccion)
        End Function

    End Class

End Namespace
