Namespace samm_datos

    ''' <summary>
    ''' Attribute value of a piece of equipment. It can be created empty and inserted, or loaded by
    ''' id and updated.
    ''' </summary>
    <Serializable()>
    Public Class equ_equipoAtributo
        Inherits entidad

        ''' <summary>
        ''' New row with only active=1 set; each column must be set before f_strInsertar to be part
        ''' of the insert.
        ''' </summary>
        Public Sub New(ByVal p_int_usuario As Integer)
            MyBase.New("equ_equipoatributo", p_int_usuario)
        End Sub

        ''' <summary>
        ''' Loads by id; an unknown or invalid id leaves an empty row with a_int_id 0.
        ''' </summary>
        Public Sub New(ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            MyBase.New("equ_equipoatributo", p_obj_id, p_int_usuario)
        End Sub

        Public Property a_int_id_atributo As Integer
            Get
                ' Reads 0 when the column is null or missing.
                Return f_int_valor("id_atributo")
            End Get
            Set(value As Integer)
                ' Stores 0 as 0, not null, so clearing a link through this property writes 0.
                s_valor("id_atributo", value)
            End Set
        End Property

        Public Property a_int_id_equipo As Integer
            Get
                Return f_int_valor("id_equipo")
            End Get
            Set(value As Integer)
                s_valor("id_equipo", value)
            End Set
        End Property

        ''' <summary>
        ''' Same rule as the other ids: null reads 0, and setting 0 writes 0.
        ''' </summary>
        Public Property a_int_id_opcionAtributo As Integer
            Get
                Return f_int_valor("id_opcionatributo")
            End Get
            Set(value As Integer)
                s_valor("id_opcionatributo", value)
            End Set
        End Property

        Public Property a_int_id_documento_ot As Integer
            Get
                ' The column name "id_documento.ot" keeps the dot inside its quotes.
                Return f_int_valor("id_documento.ot")
            End Get
            Set(value As Integer)
                s_valor("id_documento.ot", value)
            End Set
        End Property

        Public Property a_int_id_pruebaCheckList As Integer
            Get
                Return f_int_valor("id_pruebachecklist")
            End Get
            Set(value As Integer)
                s_valor("id_pruebachecklist", value)
            End Set
        End Property

        ''' <summary>
        ''' Only set values enter an insert. Loaded rows write back every loaded column on update.
        ''' </summary>
        Public Property a_int_id_reporteTecnico As Integer
            Get
                Return f_int_valor("id_reportetecnico")
            End Get
            Set(value As Integer)
                s_valor("id_reportetecnico", value)
            End Set
        End Property

        Public Property a_dat_fecha_ff As Date
            Get
                ' Null reads as Date.MinValue, so compare against it to detect a missing date.
                Return CDate(If(f_obj_valor("fecha_ff"), Date.MinValue))
            End Get
            Set(value As Date)
                ' A Date can never be Nothing, so this setter cannot store null; assigning
                ' Date.MinValue writes that date.
                s_valor("fecha_ff", value)
            End Set
        End Property

        Public Property a_str_equipoAtributo As String
            Get
                ' Reads "" for null, so an empty text and a missing value look the same.
                Return f_str_valor("equipoatributo")
            End Get
            Set(value As String)
                ' Setting Nothing stores DBNull, so the update writes an SQL null.
                s_valor("equipoatributo", value)
            End Set
        End Property

        ''' <summary>
        ''' Queries the view v_equ_equipoatributo; the where text goes in as written and only the
        ''' company is a parameter.
        ''' </summary>
        Public Shared Function f_dttequ_equipoAtributos(ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Return f_dtt_consultar("v_equ_equipoatributo", p_str_where, p_str_orden, p_str_campos, p_str_empresa)
        End Function

        ''' <summary>
        ''' Fixes the table name for the base method; the flag is turned into 1 or 0, and id_usuario
        ''' is set to the given user.
        ''' </summary>
        Public Shared Overloads Function f_strActivarXID(ByVal p_obj_id As Object, ByVal p_obj_activo As Object, ByVal p_int_usuario As Integer, ByVal p_obj_transaccion As Object) As String
            Return f_strActivarXID("equ_equipoatributo", p_obj_id, p_obj_activo, p_int_usuario, p_obj_transaccion)
        End Function

    End Class

End Namespace
