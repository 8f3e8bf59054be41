Namespace samm_datos

    ''' <summary>
    ''' Document subtype row, with its parent type id and two display flags.
    ''' </summary>
    <Serializable()>
    Public Class doc_subtipoDocumento
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("doc_subtipodocumento", p_obj_id, p_int_usuario)
        End Sub

        Public ReadOnly Property a_int_id_tipoDocumento As Integer
            Get
                ' The key is written in lower case, but the value lookup ignores case anyway.
                Return f_int_valor("id_tipodocumento")
            End Get
        End Property

        Public ReadOnly Property a_bol_mostrarValoresEjecutados As Boolean
            Get
                ' Flags are read as integers: 1 is True, while null, 0 or any other number is
                ' False.
                Return f_bol_valor("mostrarvaloresejecutados")
            End Get
        End Property

        ''' <summary>
        ''' Same rule as above; a missing row reads False.
        ''' </summary>
        Public ReadOnly Property a_bol_verIncoterm As Boolean
            Get
                Return f_bol_valor("verincoterm")
            End Get
        End Property

        ''' <summary>
        ''' Queries the table, not a view, so only subtype columns are available to the where and
        ''' order text.
        ''' </summary>
        Public Shared Function f_dttdoc_subtipoDocumentos(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("doc_subtipodocumento", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
