Namespace samm_datos

    ''' <summary>
    ''' Work-order row. The number, prefix and client come from the doc_documento row that has the
    ''' same id.
    ''' </summary>
    <Serializable()>
    Public Class doc_documento_ot
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            ' Must run before the next line, because a_int_id is only set once the base has loaded
            ' the row.
            MyBase.New("doc_documento.ot", p_obj_id, p_int_usuario)
            ' Uses the work order's own id as the document id. When no work order row was found,
            ' the id is 0, and the document comes back empty with 0 and "" values.
            m_obj_documento = New doc_documento(a_int_id, p_int_usuario)
        End Sub

        ''' <summary>
        ''' Loaded once in the constructor, so later changes to the document row are not seen.
        ''' </summary>
        Private m_obj_documento As doc_documento

        Public ReadOnly Property a_int_id_equipo As Integer
            Get
                Return f_int_valor("id_equipo")
            End Get
        End Property

        ''' <summary>
        ''' These three properties all read the document loaded at construction, not the
        ''' "doc_documento.ot" row.
        ''' </summary>
        Public ReadOnly Property a_int_documento_numero As Integer
            Get
                Return m_obj_documento.a_int_documento_numero
            End Get
        End Property

        Public ReadOnly Property a_str_prefijo As String
            Get
                Return m_obj_documento.a_str_prefijo
            End Get
        End Property

        Public ReadOnly Property a_int_id_tercero_cliente As Integer
            Get
                Return m_obj_documento.a_int_id_tercero_cliente
            End Get
        End Property

        ''' <summary>
        ''' The view can join the document columns, so they can be filtered on here even though the
        ''' entity reads them through m_obj_documento.
        ''' </summary>
        Public Shared Function f_dttdoc_documento_otes(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("v_doc_documento.ot", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
