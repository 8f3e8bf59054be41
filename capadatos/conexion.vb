Imports System.Configuration
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace samm_datos

    ''' <summary>
    ''' The one query function of the data layer. The SQL the callers write is SQL Server's; this
    ''' bridges it to PostgreSQL: [x] becomes "x" in lower case, "top N" becomes "limit N", and each
    ''' result column gets the select list's spelling (alias where there is one), a repeat that
    ''' differs only in case suffixed with 1, 2... as a DataAdapter does.
    ''' </summary>
    Public Class conexion

        Private Shared m_str_cadena As String

        ''' <summary>Connection string "samm" of the configuration.</summary>
        Public Shared Property a_str_cadena As String
            Get
                If m_str_cadena Is Nothing Then
                    Dim t_obj_cadena As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("samm")
                    If t_obj_cadena IsNot Nothing Then m_str_cadena = t_obj_cadena.ConnectionString
                End If
                Return m_str_cadena
            End Get
            Set(value As String)
                m_str_cadena = value
            End Set
        End Property

        Public Shared Function f_str_traducir(ByVal p_str_sql As String) As String
            Dim t_str_sql As String = Regex.Replace(p_str_sql, "\[([^\]]+)\]", Function(m) """" & m.Groups(1).Value.ToLowerInvariant() & """")
            Dim t_mat_top As Match = Regex.Match(t_str_sql, "^\s*select\s+(distinct\s+)?top\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If t_mat_top.Success Then
                t_str_sql = "select " & t_mat_top.Groups(1).Value & t_str_sql.Substring(t_mat_top.Length) & " limit " & t_mat_top.Groups(2).Value
            End If
            Return t_str_sql
        End Function

        ''' <summary>Runs a query and returns its rows; values go in as parameters @p0, @p1...</summary>
        Public Shared Function f_dtt_consultar(ByVal p_str_sql As String, ByVal p_str_campos As String, ByVal ParamArray p_obj_valores() As Object) As DataTable
            Dim t_dtt_datos As New DataTable()
            Using t_con As New NpgsqlConnection(a_str_cadena)
                t_con.Open()
                Using t_cmd As New NpgsqlCommand(f_str_traducir(p_str_sql), t_con)
                    s_agregarParametros(t_cmd, p_obj_valores)
                    Using t_ada As New NpgsqlDataAdapter(t_cmd)
                        t_ada.Fill(t_dtt_datos)
                    End Using
                End Using
            End Using
            s_nombrarColumnas(t_dtt_datos, p_str_campos)
            Return t_dtt_datos
        End Function

        ''' <summary>Runs a command, in the transaction when one is given; returns the first value of the first row.</summary>
        Public Shared Function f_obj_ejecutar(ByVal p_str_sql As String, ByVal p_obj_transaccion As Object, ByVal ParamArray p_obj_valores() As Object) As Object
            Dim t_trn As NpgsqlTransaction = TryCast(p_obj_transaccion, NpgsqlTransaction)
            If t_trn IsNot Nothing Then
                Using t_cmd As New NpgsqlCommand(f_str_traducir(p_str_sql), t_trn.Connection, t_trn)
                    s_agregarParametros(t_cmd, p_obj_valores)
                    Return t_cmd.ExecuteScalar()
                End Using
            End If
            Using t_con As New NpgsqlConnection(a_str_cadena)
                t_con.Open()
                Using t_cmd As New NpgsqlCommand(f_str_traducir(p_str_sql), t_con)
                    s_agregarParametros(t_cmd, p_obj_valores)
                    Return t_cmd.ExecuteScalar()
                End Using
            End Using
        End Function

        ''' <summary>" and [alias.]eid=@pN" with the company added to the values; "" for no company.</summary>
        Public Shared Function f_str_filtroEmpresa(ByVal p_str_alias As String, ByVal p_str_empresa As String, ByVal p_lst_valores As List(Of Object)) As String
            If String.IsNullOrEmpty(p_str_empresa) Then Return ""
            p_lst_valores.Add(CInt(p_str_empresa))
            Return " and " & If(p_str_alias = "", "", p_str_alias & ".") & "eid=@p" & (p_lst_valores.Count - 1)
        End Function

        Private Shared Sub s_agregarParametros(ByVal p_cmd As NpgsqlCommand, ByVal p_obj_valores() As Object)
            For t_int_i As Integer = 0 To p_obj_valores.Length - 1
                p_cmd.Parameters.AddWithValue("p" & t_int_i, If(p_obj_valores(t_int_i), DBNull.Value))
            Next
        End Sub

        ''' <summary>Gives the result columns the select list's spelling, as SQL Server labels them.</summary>
        Private Shared Sub s_nombrarColumnas(ByVal p_dtt_datos As DataTable, ByVal p_str_campos As String)
            If String.IsNullOrWhiteSpace(p_str_campos) Then Return
            Dim t_str_campos As String = Regex.Replace(p_str_campos.Trim(), "^(distinct\s+)?(top\s+\d+\s+)?", "", RegexOptions.IgnoreCase)
            Dim t_lst_nombres As New List(Of String)
            Dim t_int_nivel As Integer = 0
            Dim t_bol_comilla As Boolean = False
            Dim t_int_inicio As Integer = 0
            For t_int_i As Integer = 0 To t_str_campos.Length
                If t_int_i = t_str_campos.Length OrElse (t_str_campos(t_int_i) = ","c AndAlso t_int_nivel = 0 AndAlso Not t_bol_comilla) Then
                    t_lst_nombres.Add(f_str_nombreCampo(t_str_campos.Substring(t_int_inicio, t_int_i - t_int_inicio)))
                    t_int_inicio = t_int_i + 1
                ElseIf t_str_campos(t_int_i) = "'"c Then
                    t_bol_comilla = Not t_bol_comilla
                ElseIf t_str_campos(t_int_i) = "("c AndAlso Not t_bol_comilla Then
                    t_int_nivel += 1
                ElseIf t_str_campos(t_int_i) = ")"c AndAlso Not t_bol_comilla Then
                    t_int_nivel -= 1
                End If
            Next
            If t_lst_nombres.Count <> p_dtt_datos.Columns.Count OrElse t_lst_nombres.Contains(Nothing) Then Return
            For Each t_col As DataColumn In p_dtt_datos.Columns
                t_col.ColumnName = "~" & t_col.Ordinal
            Next
            For t_int_i As Integer = 0 To t_lst_nombres.Count - 1
                Dim t_str_nombre As String = t_lst_nombres(t_int_i)
                Dim t_int_sufijo As Integer = 0
                While f_bol_usado(p_dtt_datos, t_str_nombre, t_int_i)
                    t_int_sufijo += 1
                    t_str_nombre = t_lst_nombres(t_int_i) & t_int_sufijo
                End While
                p_dtt_datos.Columns(t_int_i).ColumnName = t_str_nombre
            Next
        End Sub

        Private Shared Function f_bol_usado(ByVal p_dtt_datos As DataTable, ByVal p_str_nombre As String, ByVal p_int_hasta As Integer) As Boolean
            For t_int_i As Integer = 0 To p_int_hasta - 1
                If String.Equals(p_dtt_datos.Columns(t_int_i).ColumnName, p_str_nombre, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        ''' <summary>The label of one select item: its alias, or its column name; Nothing for "*".</summary>
        Private Shared Function f_str_nombreCampo(ByVal p_str_campo As String) As String
            Dim t_str_campo As String = p_str_campo.Trim()
            Dim t_mat As Match = Regex.Match(t_str_campo, "\s+(?:as\s+)?[\[""]?([\w.]+)[\]""]?$", RegexOptions.IgnoreCase)
            If t_mat.Success Then Return t_mat.Groups(1).Value
            t_mat = Regex.Match(t_str_campo, "^(?:\w+\.)?[\[""]?([\w.]+)[\]""]?$")
            If t_mat.Success Then Return t_mat.Groups(1).Value
            If t_str_campo.EndsWith("*") Then Return Nothing
            Return t_str_campo
        End Function

    End Class

End Namespace
