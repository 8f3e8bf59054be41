Namespace samm_datos

    ''' <summary>
    ''' Shared base of the table classes: loads a row by id, inserts, updates, activates and
    ''' queries. Each property reads and writes its column by name. Every table has the columns id,
    ''' active, eid (company), licencia and id_usuario; queries read the table's view where one
    ''' gives the joined columns.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class entidad

        ''' <summary>
        ''' Table name quoted into every SQL statement. A dot inside it stays part of the name.
        ''' </summary>
        Private ReadOnly m_str_tabla As String
        ''' <summary>The acting user, stored on the rows it writes.</summary>
        Public ReadOnly Property a_int_usuario As Integer
        ''' <summary>
        ''' Column values by name. Lookups ignore case, so properties spelled in mixed case find the
        ''' lower-case names PostgreSQL returns. Null is kept as DBNull.
        ''' </summary>
        Private ReadOnly m_dic_valores As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>A new, empty row.</summary>
        Protected Sub New(ByVal p_str_tabla As String, ByVal p_int_usuario As Integer)
            m_str_tabla = p_str_tabla
            a_int_usuario = p_int_usuario
            ' Default for new rows, so an insert writes active=1. A loaded row overwrites it with
            ' the stored value.
            m_dic_valores("active") = 1
        End Sub

        ''' <summary>The row with that id; an empty one when there is none.</summary>
        Protected Sub New(ByVal p_str_tabla As String, ByVal p_obj_id As Object, ByVal p_int_usuario As Integer)
            Me.New(p_str_tabla, p_int_usuario)
            Dim t_int_id As Integer
            ' Nothing, DBNull, non-numeric text, 0 and negative ids skip the query and leave an
            ' empty row with a_int_id 0. "12" and 12 both load row 12.
            If p_obj_id Is Nothing OrElse IsDBNull(p_obj_id) OrElse Not Integer.TryParse(p_obj_id.ToString(), t_int_id) OrElse t_int_id <= 0 Then Return
            ' Passes "" for the field list so no columns are renamed; the keys stay as the
            ' database names them.
            Dim t_dtt_fila As DataTable = conexion.f_dtt_consultar("select * from """ & m_str_tabla & """ where id=@p0", "", t_int_id)
            If t_dtt_fila.Rows.Count = 0 Then Return
            For Each t_col As DataColumn In t_dtt_fila.Columns
                ' Copies every column, including id, eid, licencia and id_usuario, so a later
                ' update writes back every loaded column except these four.
                m_dic_valores(t_col.ColumnName) = t_dtt_fila.Rows(0)(t_col)
            Next
        End Sub

        Public ReadOnly Property a_int_id As Integer
            Get
                Return f_int_valor("id")
            End Get
        End Property

        Public Property a_bol_active As Boolean
            Get
                ' Any stored value other than 1 reads as inactive.
                Return f_int_valor("active") = 1
            End Get
            Set(value As Boolean)
                s_valor("active", If(value, 1, 0))
            End Set
        End Property

        ''' <summary>The column's value; Nothing for null.</summary>
        Protected Function f_obj_valor(ByVal p_str_columna As String) As Object
            Dim t_obj_valor As Object = Nothing
            ' A missing column and a null one both give Nothing.
            If m_dic_valores.TryGetValue(p_str_columna, t_obj_valor) AndAlso Not IsDBNull(t_obj_valor) Then Return t_obj_valor
            Return Nothing
        End Function

        Protected Function f_int_valor(ByVal p_str_columna As String) As Integer
            Dim t_obj_valor As Object = f_obj_valor(p_str_columna)
            ' Null or missing reads 0, so callers cannot tell it from a stored 0.
            If t_obj_valor Is Nothing Then Return 0
            ' CInt rounds fractional values to the nearest integer, with halves going to the even
            ' one: 2.5 gives 2.
            Return CInt(t_obj_valor)
        End Function

        Protected Function f_dbl_valor(ByVal p_str_columna As String) As Double
            Dim t_obj_valor As Object = f_obj_valor(p_str_columna)
            If t_obj_valor Is Nothing Then Return 0
            Return CDbl(t_obj_valor)
        End Function

        Protected Function f_str_valor(ByVal p_str_columna As String) As String
            Dim t_obj_valor As Object = f_obj_valor(p_str_columna)
            If t_obj_valor Is Nothing Then Return ""
            Return t_obj_valor.ToString()
        End Function

        ''' <summary>A flag column (integer 1/0).</summary>
        Protected Function f_bol_valor(ByVal p_str_columna As String) As Boolean
            Return f_int_valor(p_str_columna) = 1
        End Function

        Protected Sub s_valor(ByVal p_str_columna As String, ByVal p_obj_valor As Object)
            ' Nothing becomes DBNull, so the insert or update sends an SQL null.
            m_dic_valores(p_str_columna) = If(p_obj_valor, DBNull.Value)
        End Sub

        Protected Sub s_bol_valor(ByVal p_str_columna As String, ByVal p_bol_valor As Boolean)
            ' Writes True as 1 and False as 0, matching how f_bol_valor reads flags.
            s_valor(p_str_columna, If(p_bol_valor, 1, 0))
        End Sub

        ''' <summary>Inserts the row for the company and licence, and sets a_int_id; "" or the error.</summary>
        Public Function f_strInsertar(ByVal p_str_licencia As String, ByVal p_str_empresa As String, Optional ByVal p_obj_transaccion As Object = Nothing) As String
            Try
                Dim t_lst_columnas As New List(Of String)
                Dim t_lst_valores As New List(Of Object)
                ' Columns and values are added in the same loop, so they stay paired whatever
                ' order the dictionary gives.
                For Each t_par As KeyValuePair(Of String, Object) In m_dic_valores
                    If Not f_bol_columnaPropia(t_par.Key) Then
                        t_lst_columnas.Add(t_par.Key)
                        t_lst_valores.Add(t_par.Value)
                    End If
                Next
                ' The four own columns always come from the arguments and the user, never from
                ' loaded values. Example: a new row with active=1 and id_equipo=7 inserts
                ' "active","id_equipo","eid","licencia","id_usuario" as @p0..@p4.
                t_lst_columnas.AddRange({"eid", "licencia", "id_usuario"})
                ' Empty company gives a null eid. Non-numeric company text throws in CInt and
                ' comes back as the message.
                t_lst_valores.AddRange({If(String.IsNullOrEmpty(p_str_empresa), Nothing, CObj(CInt(p_str_empresa))), p_str_licencia, a_int_usuario})
                Dim t_str_sql As String = "insert into """ & m_str_tabla & """ (" & String.Join(",", t_lst_columnas.ConvertAll(Function(c) """" & c.ToLowerInvariant() & """")) &
                    ") values (" & String.Join(",", Enumerable.Range(0, t_lst_valores.Count).Select(Function(i) "@p" & i)) & ") returning id"
                ' "returning id" makes ExecuteScalar give the new key. Storing it lets a_int_id
                ' and a later f_strActualizar address the new row.
                m_dic_valores("id") = CInt(conexion.f_obj_ejecutar(t_str_sql, p_obj_transaccion, t_lst_valores.ToArray()))
                Return ""
            Catch ex As Exception
                ' Errors come back as text, not exceptions: "" means success. On failure the id is
                ' left as it was.
                Return ex.Message
            End Try
        End Function

        ''' <summary>Writes every column of the row; "" or the error.</summary>
        Public Function f_strActualizar(Optional ByVal p_obj_transaccion As Object = Nothing) As String
            Try
                Dim t_lst_columnas As New List(Of String)
                Dim t_lst_valores As New List(Of Object)
                For Each t_par As KeyValuePair(Of String, Object) In m_dic_valores
                    If Not f_bol_columnaPropia(t_par.Key) Then
                        ' The value goes in first, so the count after Add is its 1-based index;
                        ' @p0 stays free for the id added below.
                        t_lst_valores.Add(t_par.Value)
                        ' Example: active and id_equipo give "active"=@p1,"id_equipo"=@p2, with
                        ' values [id, active, id_equipo].
                        t_lst_columnas.Add("""" & t_par.Key.ToLowerInvariant() & """=@p" & t_lst_valores.Count)
                    End If
                Next
                ' The id goes in front to match the @p0 in the where clause.
                t_lst_valores.Insert(0, a_int_id)
                ' eid, licencia and id_usuario are not written, so an update does not record the
                ' acting user.
                conexion.f_obj_ejecutar("update """ & m_str_tabla & """ set " & String.Join(",", t_lst_columnas) & " where id=@p0", p_obj_transaccion, t_lst_valores.ToArray())
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>Writes the active flag; "" or the error.</summary>
        Public Function f_strActivar(Optional ByVal p_obj_transaccion As Object = Nothing) As String
            Try
                ' Writes only the active value held in memory, so set a_bol_active before calling.
                conexion.f_obj_ejecutar("update """ & m_str_tabla & """ set active=@p1 where id=@p0", p_obj_transaccion, a_int_id, f_int_valor("active"))
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        Private Shared Function f_bol_columnaPropia(ByVal p_str_columna As String) As Boolean
            ' Compared in lower case, so "ID" or "Eid" are also excluded from inserts and updates.
            Select Case p_str_columna.ToLowerInvariant()
                Case "id", "eid", "licencia", "id_usuario"
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>Sets the active flag of the row with that id; "" or the error.</summary>
        Protected Shared Function f_strActivarXID(ByVal p_str_tabla As String, ByVal p_obj_id As Object, ByVal p_obj_activo As Object, ByVal p_int_usuario As Integer, ByVal p_obj_transaccion As Object) As String
            Try
                ' Unlike f_strActivar, this also records the acting user. CInt and CBool run
                ' inside the Try, so bad input comes back as the message.
                conexion.f_obj_ejecutar("update """ & p_str_tabla & """ set active=@p1, id_usuario=@p2 where id=@p0", p_obj_transaccion, CInt(p_obj_id), If(CBool(p_obj_activo), 1, 0), p_int_usuario)
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Selects p_str_campos (every column when empty) from p_str_origen, with the where clause,
        ''' the company filter when p_str_empresa is not empty, and the order.
        ''' </summary>
        Friend Shared Function f_dtt_consultar(ByVal p_str_origen As String, ByVal p_str_where As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_empresa As String) As DataTable
            Dim t_lst_valores As New List(Of Object)
            ' The where text is put in parentheses so an "or" in it cannot escape the company
            ' filter. A blank where becomes true so the " and eid=" part still parses. Example:
            ' where "active=1" with company "3" gives where (active=1) and eid=@p0 with values
            ' [3].
            Dim t_str_sql As String = "select " & If(String.IsNullOrWhiteSpace(p_str_campos), "*", p_str_campos) & " from """ & p_str_origen & """ where " &
                If(String.IsNullOrWhiteSpace(p_str_where), "true", "(" & p_str_where & ")") & conexion.f_str_filtroEmpresa("", p_str_empresa, t_lst_valores)
            ' The order text is joined as written. A field list such as "top 5 id, nombre" gives
            ' "select top 5 id, nombre ...", which conexion turns into a limit 5 placed after this
            ' order by.
            If Not String.IsNullOrWhiteSpace(p_str_orden) Then t_str_sql &= " order by " & p_str_orden
            ' The field list is passed on so the result columns take its spelling or aliases.
            Return conexion.f_dtt_consultar(t_str_sql, p_str_campos, t_lst_valores.ToArray())
        End Function

    End Class

End Namespace
