Namespace samm_datos

    ''' <summary>
    ''' Document row loaded by id. Its values are read-only here, and the subtype classes reach it
    ''' through its id.
    ''' </summary>
    <Serializable()>
    Public Class doc_documento
        Inherits entidad

        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("doc_documento", p_obj_id, p_int_usuario)
        End Sub

        ''' <summary>
        ''' Both type ids read 0 when the row is missing, so a 0 cannot tell an empty document from
        ''' a null column.
        ''' </summary>
        Public ReadOnly Property a_int_id_tipodocumento As Integer
            Get
                Return f_int_valor("id_tipodocumento")
            End Get
        End Property

        Public ReadOnly Property a_int_id_subtipoDocumento As Integer
            Get
                Return f_int_valor("id_subtipodocumento")
            End Get
        End Property

        ''' <summary>
        ''' Integer columns go through CInt, so a non-numeric stored value throws instead of reading
        ''' 0.
        ''' </summary>
        Public ReadOnly Property a_int_id_moneda As Integer
            Get
                Return f_int_valor("id_moneda")
            End Get
        End Property

        Public ReadOnly Property a_int_documento_numero As Integer
            Get
                Return f_int_valor("documento_numero")
            End Get
        End Property

        Public ReadOnly Property a_int_id_tercero_cliente As Integer
            Get
                Return f_int_valor("id_tercero_cliente")
            End Get
        End Property

        ''' <summary>
        ''' Reads "" when null, unlike the numeric properties, which read 0.
        ''' </summary>
        Public ReadOnly Property a_str_prefijo As String
            Get
                Return f_str_valor("prefijo")
            End Get
        End Property

        ''' <summary>
        ''' Amounts read 0 for a null value, so a planned total that was never set looks the same as
        ''' a planned total of zero.
        ''' </summary>
        Public ReadOnly Property a_dbl_totalPlaneado As Double
            Get
                Return f_dbl_valor("totalplaneado")
            End Get
        End Property

        Public ReadOnly Property a_dbl_costoPlaneado As Double
            Get
                Return f_dbl_valor("costoplaneado")
            End Get
        End Property

        ''' <summary>
        ''' The executed amounts are separate columns from the planned ones, and neither is derived
        ''' from the other here.
        ''' </summary>
        Public ReadOnly Property a_dbl_total As Double
            Get
                Return f_dbl_valor("total")
            End Get
        End Property

        Public ReadOnly Property a_dbl_costo As Double
            Get
                Return f_dbl_valor("costo")
            End Get
        End Property

        Public ReadOnly Property a_dbl_ivaPlaneado As Double
            Get
                Return f_dbl_valor("ivaplaneado")
            End Get
        End Property

        ''' <summary>
        ''' Queries go to the view v_doc_documento while the constructor loads from the table
        ''' doc_documento, so a where clause may name columns that a_ properties cannot read.
        ''' </summary>
        Public Shared Function f_dttdoc_documentos(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("v_doc_documento", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

    End Class

End Namespace
