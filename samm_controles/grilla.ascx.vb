Imports System.Web.UI

Namespace samm_controles

    ''' <summary>
    ''' A grid of a table's rows with a select link per row; the selected row's id is
    ''' a_int_valorSeleccionado and selecting raises Seleccionar.
    ''' </summary>
    Partial Public Class controles_grilla
        Inherits UserControl

        Protected WithEvents grd_datos As GridView
        ''' <summary>
        ''' Kept from the last s_enlazar so that RowDataBound, which fires during DataBind, knows
        ''' whether to hide the id cell.
        ''' </summary>
        Private m_bol_mostrarId As Boolean

        Public Event Seleccionar(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>Shows the rows of p_dtt; the id column only when p_bol_mostrarId.</summary>
        Public Sub s_enlazar(ByVal p_dtt As DataTable, ByVal p_bol_mostrarId As Boolean)
            m_bol_mostrarId = p_bol_mostrarId
            ' With no id column the grid has no data keys, and a_int_valorSeleccionado then
            ' returns 0 instead of reading a key.
            grd_datos.DataKeyNames = If(p_dtt.Columns.Contains("id"), New String() {"id"}, New String() {})
            ' Cleared before binding so that a row index from the previous data cannot point at a
            ' different row of the new table.
            grd_datos.SelectedIndex = -1
            grd_datos.DataSource = p_dtt
            grd_datos.DataBind()
        End Sub

        Public ReadOnly Property a_int_valorSeleccionado() As Integer
            Get
                If grd_datos.SelectedIndex < 0 OrElse grd_datos.DataKeyNames.Length = 0 Then Return 0
                Return CInt(grd_datos.SelectedDataKey.Value)
            End Get
        End Property

        Public Property a_int_indiceSeleccionado() As Integer
            Get
                Return grd_datos.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                grd_datos.SelectedIndex = value
            End Set
        End Property

        Protected Sub grd_datos_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles grd_datos.RowDataBound
            If m_bol_mostrarId Then Return
            ' The column position is read from DataSource, so this expects s_enlazar's DataTable;
            ' the +1 assumes one cell before the data columns, e.g. id at column 0 hides cell 1.
            Dim t_int_col As Integer = CType(grd_datos.DataSource, DataTable).Columns.IndexOf("id")
            If t_int_col >= 0 Then e.Row.Cells(t_int_col + 1).Visible = False
        End Sub

        Protected Sub grd_datos_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grd_datos.SelectedIndexChanged
            RaiseEvent Seleccionar(Me, e)
        End Sub
    End Class

End Namespace
