''' <summary>
''' Document states (doc_estadoTipoDocumento, by code per document type) and the moves between
''' them allowed per subtype (doc_estadoTipoDocumento_subtipodocumento: from id_estadoTipoDocumento
''' to id_estadoTipoDocumento_siguiente; subtype or role 0/null = any).
''' </summary>
Public Class Documento

    ''' <summary>A document can be edited while it exists and is neither closed (CER) nor cancelled (CAN).</summary>
    Public Shared Function f_bln_puedeEditar(ByVal p_int_idDocumento As Integer) As Boolean
        Dim t_obj_codigo As Object = conexion.f_obj_ejecutar("select coalesce(s.estadotipodocumento_codigo,'') from doc_documento d left join doc_estadotipodocumento s on s.id=d.id_estadotipodocumento where d.id=@p0", Nothing, p_int_idDocumento)
        Return t_obj_codigo IsNot Nothing AndAlso t_obj_codigo.ToString() <> "CER" AndAlso t_obj_codigo.ToString() <> "CAN"
    End Function

    ''' <summary>Id of the state with that code for the document type; 0 when there is none.</summary>
    Public Shared Function f_int_estadoDocumento(ByVal p_str_codigo As String, ByVal p_int_idTipoDocumento As Integer, ByVal p_str_empresa As String) As Integer
        Dim t_lst_valores As New List(Of Object) From {p_str_codigo, p_int_idTipoDocumento}
        Return CInt(If(conexion.f_obj_ejecutar("select id from doc_estadotipodocumento s where active=1 and estadotipodocumento_codigo=@p0 and id_tipodocumento=@p1" &
            conexion.f_str_filtroEmpresa("s", p_str_empresa, t_lst_valores) & " order by id limit 1", Nothing, t_lst_valores.ToArray()), 0))
    End Function

    ''' <summary>The states (id) from which a document may move to the given one.</summary>
    Public Shared Function f_dtt_estadosDisponiblesParaCerrar(ByVal p_int_idEstado As Integer, ByVal p_int_usuario As Integer, ByVal p_str_empresa As String) As DataTable
        Dim t_lst_valores As New List(Of Object) From {p_int_idEstado}
        Return conexion.f_dtt_consultar("select distinct t.id_estadotipodocumento as id from doc_estadotipodocumento_subtipodocumento t where t.active=1 and t.id_estadotipodocumento_siguiente=@p0" &
            conexion.f_str_filtroEmpresa("t", p_str_empresa, t_lst_valores) & " order by 1", "", t_lst_valores.ToArray())
    End Function

    ''' <summary>The states (id, estadoTipoDocumento) the document may move to from its current state, for the role.</summary>
    Public Shared Function f_dtt_estadosDocumentoActual(ByVal p_int_idDocumento As Integer, ByVal p_int_usuario As Integer, ByVal p_str_empresa As String, ByVal p_int_rol As Integer) As DataTable
        Dim t_lst_valores As New List(Of Object) From {p_int_idDocumento, p_int_rol}
        Return conexion.f_dtt_consultar("select distinct s.id, s.estadotipodocumento as ""estadoTipoDocumento"" from doc_documento d" &
            " join doc_estadotipodocumento_subtipodocumento t on t.id_estadotipodocumento=d.id_estadotipodocumento and coalesce(nullif(t.id_subtipodocumento,0),d.id_subtipodocumento)=d.id_subtipodocumento" &
            " join doc_estadotipodocumento s on s.id=t.id_estadotipodocumento_siguiente" &
            " where d.id=@p0 and t.active=1 and s.active=1 and coalesce(nullif(t.id_perfil,0),@p1)=@p1" & conexion.f_str_filtroEmpresa("t", p_str_empresa, t_lst_valores), "", t_lst_valores.ToArray())
    End Function

    ''' <summary>Whether the subtype is one of the pre-settlement subtypes listed in gen_config 'subtiposPreliquidacion' (ids joined by ",").</summary>
    Public Shared Function f_bol_esPreliquidacion(ByVal p_obj_subtipo As capadatos.samm_datos.doc_subtipoDocumento, ByVal p_str_empresa As String) As Boolean
        Dim t_lst_valores As New List(Of Object) From {p_obj_subtipo.a_int_id.ToString()}
        Return CInt(conexion.f_obj_ejecutar("select count(*) from gen_config c where c.active=1 and c.config='subtiposPreliquidacion' and @p0=any(string_to_array(replace(c.valor,' ',''),','))" &
            conexion.f_str_filtroEmpresa("c", p_str_empresa, t_lst_valores), Nothing, t_lst_valores.ToArray())) > 0
    End Function

End Class
