Namespace samm_datos

    ''' <summary>
    ''' Row of the table cat_pruebachecklist, loaded by id and read through its column values.
    ''' </summary>
    <Serializable()>
    Public Class cat_pruebaCheckList
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("cat_pruebachecklist", p_obj_id, p_int_usuario)
        End Sub

        ''' <summary>
        ''' Reads "" for a null or missing value, so an empty text and no row look the same.
        ''' </summary>
        Public ReadOnly Property a_str_pruebaCheckList As String
            Get
                Return f_str_valor("pruebachecklist")
            End Get
        End Property

        ''' <summary>
        ''' Queries the table itself rather than a view, so only its own columns can be selected or
        ''' filtered on.
        ''' </summary>
        Public Shared Function f_dttcat_pruebaCheckListes(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("cat_pruebachecklist", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
