' Shows the items of one document in a grid as an indented tree of formatted money and quantity
' text, lets the user pick which columns to show, and keeps that choice as a per-page preference.
' s_enlazar loads the document and its subtype. s_enlazarDetalle then fetches the items, flattens
' them depth-first through s_estructuraItemDocumento into the all-string m_dtt_tableFinal, and
' binds it. The grid's bound events fill the footer totals, shorten long item text and bind each
' row's attachments. After binding, each row gets a click popup linking to its parent and
' suggesting documents, s_mostrarCheck builds the column checklist and applies saved or default
' visibility, and s_permisoVerCostosYValores hides what the role may not see. m_obj_documento and
' t_obj_subTipoDocumento are plain fields loaded by s_enlazar (the document also by
' bti_aceptar_Click), while the currency kept in ViewState is reloaded whenever rows or the footer
' are formatted.
Imports System.Web.UI.WebControls
Imports samm_web.web


Imports samm_logica.Miscelanea

Partial Class controles_doc_inc_detalle
    Inherits Componente

    ''' <summary>
    ''' Flattened copy of the item table with every column typed String, filled in tree order by
    ''' s_estructuraItemDocumento and used as the grid's data source.
    ''' </summary>
    Private m_dtt_tableFinal As DataTable
    Private m_obj_documento As capadatos.samm_datos.doc_documento
    Private t_obj_subTipoDocumento As capadatos.samm_datos.doc_subtipoDocumento
    ''' <summary>
    ''' informa el numero  de Ingresos para mostrar los valores
    ''' </summary>
    Private Property m_int_ingresos() As Integer
        Get
            ' ViewState returns Object; an unset key yields Nothing, which converts to 0 for this
            ' Integer.
            Return ViewState("m_int_ingresos")
        End Get
        Set(ByVal value As Integer)
            ViewState("m_int_ingresos") = value
        End Set
    End Property
    ''' <summary>
    ''' representa la moneda del documento
    ''' </summary>
    Private Property a_obj_moneda() As capadatos.samm_datos.gen_moneda
        Get
            ' Kept in ViewState so it survives postbacks; both currency helpers read its
            ' abbreviation, so it must be set before either runs, which s_estructuraItemDocumento
            ' and the footer branch of grd_items_RowDataBound do.
            Return ViewState("a_obj_moneda")
        End Get
        Set(ByVal value As capadatos.samm_datos.gen_moneda)
            ViewState("a_obj_moneda") = value
        End Set
    End Property
    'columnas que son numeros y deben tener formato numero
    Const INT_COLUMNA_VALORPLA As Integer = 5
    ''' <summary>
    ''' Indices into grd_items.Columns used by s_permisoVerCostosYValores; INT_COLUMNA_COSTOEJE is
    ''' also reused in s_estructuraItemDocumento as a column position in the fetched DataTable, a
    ''' different index space, and INT_COLUMNA_VALORUNI is the value of the unit-value checklist
    ''' item.
    ''' </summary>
    Const INT_COLUMNA_VALOREJE As Integer = 6
    Const INT_COLUMNA_COSTOPLA As Integer = 7
    Const INT_COLUMNA_COSTOEJE As Integer = 8
    Const INT_COLUMNA_VALORUNI As Integer = 16
    ''' <summary>
    ''' Formats a number as currency text with the given decimals and puts the document currency's
    ''' abbreviation in place of the culture's symbol. Example: in an en-US style culture with
    ''' abbreviation "EUR" and two digits, "1234.5" becomes "$1,234.50" and then "EUR1,234.50". A
    ''' value that already holds the abbreviation is first passed through f_str_QuitarformatoMoneda
    ''' and then formatted again.
    ''' </summary>
    Private Function f_str_AgregarformatoMoneda(ByRef a_str_valor As String, ByVal p_int_numero_digitos As Integer) As String
        Dim t_str_retorno As String = a_str_valor
        If Not a_str_valor.Contains(a_obj_moneda.a_str_abreviatura) Then
            Dim t_str_valor As String
            t_str_valor = FormatCurrency(a_str_valor, p_int_numero_digitos)
            t_str_retorno = t_str_valor.Replace(System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencySymbol, a_obj_moneda.a_str_abreviatura)
        Else
            Dim t_str_valor As String
            t_str_valor = f_str_QuitarformatoMoneda(a_str_valor)
            t_str_valor = FormatCurrency(t_str_valor, p_int_numero_digitos)
            t_str_retorno = t_str_valor.Replace(System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencySymbol, a_obj_moneda.a_str_abreviatura)
        End If
        Return t_str_retorno
    End Function
    ''' <summary>
    ''' Strips a currency mark: every "$" when one is present, otherwise the abbreviation followed
    ''' by one space; group and decimal separators stay, so "$1,234.50" gives "1,234.50". Any
    ''' exception, such as a Nothing input or an unset a_obj_moneda, is swallowed and the result is
    ''' an empty string.
    ''' </summary>
    Private Function f_str_QuitarformatoMoneda(ByRef a_str_valor As String) As String
        Dim t_str_retorno As String = ""
        Try
            If InStr(a_str_valor, "$") > 0 Then
                t_str_retorno = a_str_valor.Replace("$", "")
            Else
                t_str_retorno = a_str_valor.Replace(a_obj_moneda.a_str_abreviatura & " ", "")
            End If
        Catch ex As Exception

        End Try

        Return t_str_retorno

    End Function
    ''' <summary>
    ''' Nothing is loaded or bound unless a_int_idRegistro &gt; 0. m_obj_documento and
    ''' t_obj_subTipoDocumento live only for this request, so the permission and column methods run
    ''' after this, or after bti_aceptar_Click loads the document again.
    ''' </summary>
    Public Overrides Sub s_enlazar(ByVal p_id As Integer)

        MyBase.s_enlazar(p_id)
        If a_int_idRegistro > 0 Then
            m_obj_documento = New capadatos.samm_datos.doc_documento(a_int_idRegistro, f_int_usuarioActual)
            ' The subtype decides in s_mostrarCheck whether the executed-value and incoterm
            ' columns are hidden by default.
            t_obj_subTipoDocumento = New capadatos.samm_datos.doc_subtipoDocumento(m_obj_documento.a_int_id_subtipoDocumento, f_int_usuarioActual)
            s_enlazarDetalle()
        End If

    End Sub
    Private Sub s_enlazarDetalle()

        Dim t_dtt_detalle As DataTable
        ' Restricts the fetch to items of the bound document.
        Dim t_str_where As String = "id_documento=" & a_int_idRegistro
        Dim t_str_campos As String = "id,cat_catalogo_codigoInventario"
        ' The field list turns esUrgente into the localized text column esOk through a SQL CASE,
        ' '1' mapping to the doc_ok resource text and anything else to doc_noOk; field order
        ' matters because s_estructuraItemDocumento formats by column position from the ninth
        ' column on.
        t_dtt_detalle = capadatos.samm_datos.doc_itemDocumento.f_dttdoc_itemDocumentos(t_str_where,
                                                                                       t_str_campos,
                                                                                       "id,doc_incoterm_incoterm,cat_catalogo_catalogo_codigo,id_catalogo,id_itemDocumento_superior,cat_catalogo_codigoInventario,itemDocumento,detalle,cantidadPlaneado,cantidadEjecutado,totalPlaneado,totalEjecutado,costoPlaneado,costoEjecutado,IVAplaneado, dtoplaneado, VALORUNITARIOplaneado, SUBTOTALplaneado, COSTOejecutado, subtotalPlaneado,subtotalEjecutado,dtoPlaneado ,dtoEjecutado,ivaPlaneado,ivaEjecutado,doc_itemDocumento_padre_id_documento,id_documento,cantAuxiliar,CASE WHEN esUrgente ='1'THEN '" + f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_ok") + "' ELSE '" + f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_noOk") + "' END as esOk",
                                                                                       f_str_empresaActual("doc_itemdocumento"))

        ' Every column is created as String so the grid binds the formatted money and quantity
        ' text rather than the raw numbers.
        m_dtt_tableFinal = New DataTable
        m_dtt_tableFinal.TableName = t_dtt_detalle.TableName

        For Each t_dtc_columna As DataColumn In t_dtt_detalle.Columns
            m_dtt_tableFinal.Columns.Add(t_dtc_columna.ColumnName, GetType(String))
        Next
        ' Root items are those whose id_itemDocumento_superior is 0; the recursion appends each
        ' parent before its children.
        s_estructuraItemDocumento(t_dtt_detalle, 0, "")

        grd_items.DataSource = m_dtt_tableFinal
        grd_items.DataBind()


        'proceso para ubicar posterior a la enlace, para que despliege los link
        Dim t_dtt_orden As DataTable = t_dtt_detalle.Clone()
        ' Rebuilds the raw table in the flattened order so row t_int_filas of t_dtt_detalle
        ' describes the same item as grid row t_int_filas; Select(...)(0) expects every id of the
        ' final table to exist in the raw table.
        For Each t_dtr As DataRow In m_dtt_tableFinal.Rows : t_dtt_orden.ImportRow(t_dtt_detalle.Select("id=" & t_dtr("id"))(0)) : Next
        t_dtt_detalle = t_dtt_orden
        If t_dtt_detalle.Rows.Count > 0 Then
            Dim t_int_filas As Integer = 0
            For Each t_grdr_fila As GridViewRow In grd_items.Rows
                Dim t_str_docPadre As String = ""
                Dim t_str_sugerido As String = ""

                'para saber el doc padre
                If t_dtt_detalle.Rows(t_int_filas)("doc_itemDocumento_padre_id_documento") > 0 Then
                    Dim t_obj_docPadre As New capadatos.samm_datos.doc_documento(t_dtt_detalle.Rows(t_int_filas)("doc_itemDocumento_padre_id_documento"), f_int_usuarioActual)
                    If t_obj_docPadre.a_int_id_tipodocumento > 0 Then
                        Dim t_str_codigoTipoDocumento As String = (New capadatos.samm_datos.doc_tipoDocumento(t_obj_docPadre.a_int_id_tipodocumento, -1)).a_str_tipoDocumento_codigo
                        t_str_docPadre += "<a href=""../../forms/doc/" & t_str_codigoTipoDocumento & ".aspx?id=" & t_obj_docPadre.a_int_id & """ target=""_blank"">" & (New capadatos.samm_datos.doc_documento(t_obj_docPadre.a_int_id, -1)).a_str_prefijo & " - " &
                            (New capadatos.samm_datos.doc_documento(t_obj_docPadre.a_int_id, -1)).a_int_documento_numero & "</a><br />"
                    End If
                End If

                'para saber el doc que lo sugirio
                If t_dtt_detalle.Rows(t_int_filas)("id_documento") > 0 Then
                    Dim t_dtt_pendienteDocumento_itemDocumento As DataTable
                    ' Only active pending links of this item are read, and the first row's
                    ' document is taken as the one that suggested the item.
                    t_dtt_pendienteDocumento_itemDocumento = capadatos.samm_datos.doc_pendienteDocumento_doc_itemDocumento.f_dttdoc_pendienteDocumento_doc_itemDocumentos("active = 1 and id_itemDocumento = " & t_dtt_detalle.Rows(t_int_filas)("id"), "", "", f_str_empresaActual)

                    If t_dtt_pendienteDocumento_itemDocumento.Rows.Count > 0 Then
                        Dim t_int_idDocumentoSugeridor As Integer = t_dtt_pendienteDocumento_itemDocumento.Rows(0)("doc_pendienteDocumento_id_documento")
                        Dim t_obj_docSugirio As New capadatos.samm_datos.doc_documento(t_int_idDocumentoSugeridor, f_int_usuarioActual)
                        If t_obj_docSugirio.a_int_id_tipodocumento > 0 Then
                            Dim t_str_codigoTipoDocumento As String = (New capadatos.samm_datos.doc_tipoDocumento(t_obj_docSugirio.a_int_id_tipodocumento, -1)).a_str_tipoDocumento_codigo
                            t_str_sugerido += "<a href=""../../forms/doc/" & t_str_codigoTipoDocumento & ".aspx?id=" & t_obj_docSugirio.a_int_id & """ target=""_blank"">" & t_obj_docSugirio.a_str_prefijo & " - " &
                                t_obj_docSugirio.a_int_documento_numero & "</a><br />"
                        End If
                    End If

                End If

                Dim t_lbl_uso_datos As Label = CType(t_grdr_fila.FindControl("lbl_uso_datos"), Label)
                Dim t_lbl_documentoOrigen As Label = CType(t_grdr_fila.FindControl("lbl_documentoOrigen"), Label)
                ' Both link lists are embedded in a single-quoted JavaScript string passed to
                ' s_mostrarBocadillo on click; a double click calls ocultar_bocadillo to close the
                ' popup.
                t_lbl_documentoOrigen.Attributes("onclick") = "javascript:s_mostrarBocadillo(event,'" & "Doc Padre:" & t_str_docPadre & " <br> Sugerido de: " & t_str_sugerido & " " & "')"
                t_lbl_documentoOrigen.Attributes("ondblclick") = "javascript:ocultar_bocadillo();"
                t_int_filas += 1

            Next
        End If

        ' s_permisoVerCostosYValores runs last, so the columns the role may not see stay hidden
        ' whatever s_mostrarCheck shows.
        s_mostrarCheck()
        s_permisoVerCostosYValores()
    End Sub
    ''' <summary>
    ''' procedimiento que permite seleccionar cuales columnas se mostraran y cuales no en el grilla los lbls
    ''' </summary>
    Private Sub s_mostrarCheck()
        Const INT_COD_CANTIDADPEDIR As Integer = 17
        Const INT_COD_ESURGENTE As Integer = 18
        Dim t_list_predeterminadas As New List(Of Integer)
        Dim t_obj_segudidad As New samm_logica.Seguridad
        Dim t_str_strPreferencia As String
        Dim t_lst_tempSplit() As String

        t_obj_segudidad.s_setPermisos(f_str_rolActual())
        ' Items are then added with values 0 to 18 in index order, so until the removals at the
        ' end each item's index equals its value and the grid column index it controls.
        chbValores.Items().Clear()
        Dim t_str_llave As String
        Dim t_int_consecutivo As Integer = 0

        'cod item inventario
        Dim li As New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "cat_reemplazo_cat_catalogo_repuesto_1_codigoInventario"), 0) : chbValores.Items().Add(li)

        'codigo catalogo
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "cat_catalogo_catalogo_codigo"), 1) : chbValores.Items().Add(li)

        'item docuemnto
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_itemdocumento"), 2) : chbValores.Items().Add(li)

        'incoterm
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_metadata", "doc_incoterm_incoterm"), 3) : chbValores.Items().Add(li)

        'cantidad planeado
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_cantidadplaneado"), 4) : chbValores.Items().Add(li)

        'cantidad ejecutada
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_cantidadejecutado"), 5) : chbValores.Items().Add(li)

        'total planeado 
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_totalplaneado"), 6) : chbValores.Items().Add(li)

        'total ejecutado
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_totalejecutado"), 7) : chbValores.Items().Add(li)

        'costo planeado
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_costoplaneado"), 8) : chbValores.Items().Add(li)

        'costo ejecutado
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_costoejecutado"), 9) : chbValores.Items().Add(li)

        'iva planeado
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_ivaplaneado"), 10) : chbValores.Items().Add(li)

        'iva costo ejecutados
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_ivaejecutado"), 11) : chbValores.Items().Add(li)

        'subtotal planeado
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_subtotalplaneado"), 12) : chbValores.Items().Add(li)

        'subtotal ejecutado
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_subtotalejecutado"), 13) : chbValores.Items().Add(li)

        'descuento  planeado
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_documento_descuentoplaneado"), 14) : chbValores.Items().Add(li)

        'descuento  ejecutado
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_documento_descuentoejecutado"), 15) : chbValores.Items().Add(li)

        'valor unitario
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "dis_evento_catalogo_valorunitario"), INT_COLUMNA_VALORUNI) : chbValores.Items().Add(li)

        'cantidad pedir/recibir
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_cantAuxiliar"), INT_COD_CANTIDADPEDIR) : chbValores.Items().Add(li)

        'es urgente
        li = New ListItem(f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_esurgente"), INT_COD_ESURGENTE) : chbValores.Items().Add(li)
        'permisos de verValores y verCosto
        If t_obj_segudidad.f_bol_tienePermisoItemDocumento(CType(m_obj_documento.a_int_id_tipodocumento, samm_logica.enu_tipoDocumento), "verValores") Then
            ' The verValores and verCosto checks here only restyle checklist entries 2-3 and 6-7
            ' through CSS; grid column visibility for those rights is set by
            ' s_permisoVerCostosYValores.
            chbValores.Items(2).Attributes.Add("style", "display:block")
            chbValores.Items(3).Attributes.Add("style", "display:block")    'incoterm

        Else
            chbValores.Items(2).Attributes.Add("style", "display:none")
            chbValores.Items(3).Attributes.Add("style", "display:none")

        End If
        If t_obj_segudidad.f_bol_tienePermisoItemDocumento(CType(m_obj_documento.a_int_id_tipodocumento, samm_logica.enu_tipoDocumento), "verCosto") Then
            chbValores.Items(6).Attributes.Add("style", "display:block")
            chbValores.Items(7).Attributes.Add("style", "display:block")

        Else
            chbValores.Items(6).Attributes.Add("style", "display:none")
            chbValores.Items(7).Attributes.Add("style", "display:none")
        End If

        'si es un documento cotizacion no se enviara la columa cantidad pedir/
        If New capadatos.samm_datos.doc_documento(a_int_idRegistro, f_int_usuarioActual).a_int_id_tipodocumento <> 2 Then
            ' Columns in t_list_predeterminadas are hidden by default and removed from the
            ' checklist; the quantity-to-order column 17 stays only for documents whose type id is
            ' 2.
            t_list_predeterminadas.Add(INT_COD_CANTIDADPEDIR)
        End If


        'para exportacion no se ocultaran datos exportacion
        If Not t_obj_subTipoDocumento.a_bol_mostrarValoresEjecutados() Then
            ' These are added in descending order, after 17 and before 3, so the final RemoveAt
            ' loop removes higher indices first and each index still points at the item with that
            ' value; removing 17 and then 15 leaves items 0 to 14 where they were.
            t_list_predeterminadas.AddRange({15, 13, 11, 9, 7, 5})
        End If


        If Not t_obj_subTipoDocumento.a_bol_verIncoterm() Then
            t_list_predeterminadas.Add(3)
        End If

        'this url
        Dim t_str_url() As String = System.Web.HttpContext.Current.Request.Url.AbsolutePath.Split("/")
        Dim t_str_url_s() As String = t_str_url(t_str_url.Length - 1).Split(".")
        ' The key joins the preference name with the page file name without extension; for the
        ' path /forms/doc/abc.aspx it is p_det_columnas_abc, so each page keeps its own column
        ' choice.
        t_str_llave = samm_logica.enu_preferencias.p_det_columnas.ToString() & "_" & t_str_url_s(0)

        Dim t_bol_hayCambios As Boolean = False

        t_str_strPreferencia = f_str_leerPreferencia(t_str_llave)
        ' The preference is a comma list of column indices as written by bti_aceptar_Click; an
        ' empty preference splits into one empty element.
        t_lst_tempSplit = t_str_strPreferencia.Split(",")
        'columnas de comparativa cotizacion no tienen s_mostrarCheck
        If t_list_predeterminadas.Count > 0 Then
            ' An empty preference leaves t_bol_hayCambios False; otherwise it turns True as soon
            ' as a saved column is not one of the default-hidden ones.
            If t_lst_tempSplit.Length = 1 AndAlso String.IsNullOrEmpty(t_lst_tempSplit(0)) Then
            Else
                For Each t_str_columna In t_lst_tempSplit
                    If Not String.IsNullOrEmpty(t_str_columna) Then
                        If Not t_list_predeterminadas.Contains(t_str_columna) Then
                            t_bol_hayCambios = True
                            Exit For
                        End If
                    End If

                Next

            End If
        End If

        ' With nothing saved the defaults apply: with 19 checklist items, columns 0 to 19
        ' inclusive are each shown unless listed in t_list_predeterminadas.
        If (String.IsNullOrEmpty(t_lst_tempSplit(0)) AndAlso Not t_bol_hayCambios) Then            'primera vez
            For intCol = 0 To chbValores.Items.Count
                grd_items.Columns(intCol).Visible = Not t_list_predeterminadas.Contains(intCol)
            Next
        Else
            ' With a saved choice, a column up to the third-last is shown and checked only if it
            ' is saved and not default-hidden, while the last two grid columns keep their markup
            ' setting; saved "0,2,5" with 5 default-hidden shows columns 0 and 2 only.
            For intCol = 0 To grd_items.Columns.Count - 3
                If Not t_list_predeterminadas.Contains(intCol) AndAlso Array.IndexOf(t_lst_tempSplit, intCol.ToString) > -1 Then
                    chbValores.Items(intCol).Selected = True
                    grd_items.Columns(intCol).Visible = True
                Else
                    grd_items.Columns(intCol).Visible = False
                    chbValores.Items(intCol).Selected = False
                End If
            Next
        End If

        For Each intCol In t_list_predeterminadas
            ' Removal is by index and depends on the descending order in which the default-hidden
            ' entries were added.
            chbValores.Items.RemoveAt(intCol)
        Next



        End Sub
    ''' <summary>
    ''' Appends to m_dtt_tableFinal, depth first, the children of p_int_idSuperior and all their
    ''' descendants, each with its item text prefixed by p_str_tab; the superior links must form a
    ''' tree, since the recursion only stops at items with no children.
    ''' </summary>
    Private Sub s_estructuraItemDocumento(ByVal p_dtt_items As DataTable, ByVal p_int_idSuperior As Integer, ByVal p_str_tab As String)

        Dim t_dtr_fila As DataRow
        Dim t_dtv_items As New DataView(p_dtt_items, "id_itemDocumento_superior=" & p_int_idSuperior, "", DataViewRowState.CurrentRows)
        Dim t_dtt_items As DataTable = t_dtv_items.ToTable
        ' Named money columns use the culture's currency decimals, while quantities and
        ' later-position columns use the configured decimal count read below.
        Dim t_int_decimales As Integer = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalDigits
        Dim t_str_valor As String
        For Each t_dtr_itemDoc As DataRow In t_dtt_items.Rows
            t_dtr_fila = m_dtt_tableFinal.NewRow()
            Dim t_int_col = 0
            ' The document, its currency and the decimal setting are loaded again for every item
            ' row; a_obj_moneda must be set here because the format helpers read it.
            Dim t_obj_Doc As New capadatos.samm_datos.doc_documento(a_int_idRegistro, f_int_usuarioActual)
            a_obj_moneda = New capadatos.samm_datos.gen_moneda(t_obj_Doc.a_int_id_moneda, f_int_usuarioActual)

            Dim numeroDecimales As Integer = 0
            ' numeroDecimales comes from the f_int_NumeroDecimales config of the general module;
            ' it stays 0 when no row exists or the value is "0", and both Select Case branches
            ' assign the same number.
            Dim t_dtt_configuraciones As DataTable = capadatos.samm_datos.gen_config.f_dttgen_configes(" config='" & samm_logica.enu_config.f_int_NumeroDecimales.ToString() & "' and modulo='general'", "", "", "")
            If t_dtt_configuraciones.Rows.Count > 0 Then
                If t_dtt_configuraciones.Rows(0)("valor").ToString <> "0" Then
                    Select Case samm_logica.enu_config.f_int_NumeroDecimales.ToString()
                        Case samm_logica.enu_config.f_int_NumeroDecimales.ToString()
                            numeroDecimales = CInt(t_dtt_configuraciones.Rows(0)("valor").ToString)
                        Case Else
                            numeroDecimales = CInt(t_dtt_configuraciones.Rows(0)("valor").ToString)
                    End Select
                Else
                    numeroDecimales = 0
                End If
            End If
            For Each t_dc_col As DataColumn In t_dtt_items.Columns
                If t_dc_col.ColumnName = "dtoplaneado" _
                    Or t_dc_col.ColumnName = "totalPlaneado" _
                    Or t_dc_col.ColumnName = "totalEjecutado" _
                    Or t_dc_col.ColumnName = "costoPlaneado" _
                    Or t_dc_col.ColumnName = "costoEjecutado" _
                    Or t_dc_col.ColumnName = "VALORUNITARIOplaneado" _
                    Or t_dc_col.ColumnName = "SUBTOTALplaneado" _
                    Or t_dc_col.ColumnName = "COSTOejecutado1" _
                    Or t_dc_col.ColumnName = "subtotalPlaneado1" _
                    Or t_dc_col.ColumnName = "subtotalEjecutado" _
                    Or t_dc_col.ColumnName = "ivaPlaneado1" _
                    Or t_dc_col.ColumnName = "ivaEjecutado" _
                    Or t_dc_col.ColumnName = "IVAplaneado" _
                    Then
                    'si es un a exportar
                    If t_obj_Doc.a_int_id_subtipoDocumento = 2 Then
                        ' For subtype id 2 a money value is formatted and then stripped, otherwise
                        ' it carries the abbreviation; in an en-US style culture with "EUR", 1500
                        ' becomes "1,500.00" here and "EUR1,500.00" in the other branch.
                        t_dtr_fila(t_dc_col.ColumnName) = f_str_QuitarformatoMoneda(FormatCurrency(t_dtr_itemDoc(t_dc_col.ColumnName), t_int_decimales))
                    Else
                        t_str_valor = (f_str_AgregarformatoMoneda(t_dtr_itemDoc(t_dc_col.ColumnName), t_int_decimales))
                        t_dtr_fila(t_dc_col.ColumnName) = t_str_valor
                    End If
                ElseIf t_dc_col.ColumnName = "esOk" Then
                    t_dtr_fila(t_dc_col.ColumnName) = t_dtr_itemDoc(t_dc_col.ColumnName)
                ElseIf t_dc_col.ColumnName = "cantidadPlaneado" _
                    Or t_dc_col.ColumnName = "cantidadEjecutado" _
                    Or t_dc_col.ColumnName = "dtoEjecutado" _
                Then
                    ' Quantities and dtoEjecutado use the configured decimals and lose the symbol,
                    ' so 3 with numeroDecimales 2 reads "3.00".
                    t_dtr_fila(t_dc_col.ColumnName) = f_str_QuitarformatoMoneda(FormatCurrency(t_dtr_itemDoc(t_dc_col.ColumnName), numeroDecimales))
                ElseIf t_int_col >= INT_COLUMNA_COSTOEJE Then
                    ' si es una exportacion valores normales
                    If t_obj_Doc.a_int_id_subtipoDocumento = 2 Then
                        ' Any other column at position 8 or later of the fetched table lands in
                        ' this branch, so moving fields in the select list changes which columns
                        ' get numeric formatting.
                        t_dtr_fila(t_dc_col.ColumnName) = f_str_QuitarformatoMoneda(FormatCurrency(t_dtr_itemDoc(t_dc_col.ColumnName), numeroDecimales))
                    Else
                        t_dtr_fila(t_dc_col.ColumnName) = f_str_AgregarformatoMoneda(t_dtr_itemDoc(t_dc_col.ColumnName), numeroDecimales)
                    End If
                Else
                    ' Unnamed columns before position 8, such as id, are copied unchanged.
                    t_dtr_fila(t_dc_col.ColumnName) = t_dtr_itemDoc(t_dc_col.ColumnName)
                End If
                t_int_col += 1
            Next
            ' Indentation grows by f_str_espacios(3) per level, so a grandchild of a root item
            ' carries two such prefixes.
            t_dtr_fila("itemDocumento") = p_str_tab & t_dtr_fila("itemDocumento")

            m_dtt_tableFinal.Rows.Add(t_dtr_fila)
            ' The row is added before recursing so its descendants appear directly below it.
            s_estructuraItemDocumento(p_dtt_items, t_dtr_itemDoc("id"), p_str_tab & f_str_espacios(3))

        Next
        
    End Sub
    ''' <summary>
    ''' Runs after the whole grid is bound; each row's adjunto control is pointed at the
    ''' doc_itemDocumento table and at the item id read from lbl_id, then bound with the document
    ''' id.
    ''' </summary>
    Protected Sub grd_items_DataBound(ByVal sender As Object, ByVal e As System.EventArgs) Handles grd_items.DataBound
        Dim t_int_filas As Integer = 0
        Dim t_obj_item As capadatos.samm_datos.doc_itemDocumento = Nothing
        For Each t_grdr_fila As GridViewRow In grd_items.Rows
            ' lbl_id must hold a numeric item id, as CInt throws otherwise.
            t_obj_item = New capadatos.samm_datos.doc_itemDocumento(CInt(CType(t_grdr_fila.FindControl("lbl_id"), Label).Text), -1)
            t_int_filas = t_obj_item.a_int_id()
            Dim t_adjuntos As samm_controles.adjunto = CType(t_grdr_fila.FindControl("adjuntos"), samm_controles.adjunto)
            t_adjuntos.str_nombre_tabla = "doc_itemDocumento"
            t_adjuntos.int_id_documento = t_int_filas
            t_adjuntos.str_tabla = "doc_itemDocumento"
            t_adjuntos.s_enlazar(a_int_idRegistro)
        Next
    End Sub

    Protected Sub grd_items_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grd_items.RowDataBound
        Dim t_lbl_textControlGrid As Label
        If e.Row.RowType = DataControlRowType.Footer Then
            ' Footer totals come from m_obj_documento, so s_enlazar must have loaded the document
            ' in this request before DataBind; planned and executed totals, costs and planned VAT
            ' all use the culture's currency decimals.
            Dim t_obj_Doc As New capadatos.samm_datos.doc_documento(a_int_idRegistro, f_int_usuarioActual)
            a_obj_moneda = New capadatos.samm_datos.gen_moneda(t_obj_Doc.a_int_id_moneda, f_int_usuarioActual)
            Dim t_int_decimales As Integer = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalDigits

            t_lbl_textControlGrid = CType(e.Row.FindControl("lbl_TOTTotalPlaneado"), Label)
            t_lbl_textControlGrid.Text = f_str_AgregarformatoMoneda(m_obj_documento.a_dbl_totalPlaneado, t_int_decimales)

            t_lbl_textControlGrid = CType(e.Row.FindControl("lbl_TOTcostoPlaneado"), Label)
            t_lbl_textControlGrid.Text = f_str_AgregarformatoMoneda(m_obj_documento.a_dbl_costoPlaneado, t_int_decimales)


            'documeto ejecutado
            t_lbl_textControlGrid = CType(e.Row.FindControl("lbl_TOTTotalEjecutado"), Label)
            t_lbl_textControlGrid.Text = f_str_AgregarformatoMoneda(m_obj_documento.a_dbl_total, t_int_decimales)

            t_lbl_textControlGrid = CType(e.Row.FindControl("lbl_TOTcostoEjecutado"), Label)
            t_lbl_textControlGrid.Text = f_str_AgregarformatoMoneda(m_obj_documento.a_dbl_costo, t_int_decimales)

            t_lbl_textControlGrid = CType(e.Row.FindControl("lbl_TOTIvaPlaneado"), Label)
            t_lbl_textControlGrid.Text = f_str_AgregarformatoMoneda(m_obj_documento.a_dbl_ivaPlaneado, t_int_decimales)
        End If

        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim t_lbl_item As Label
            t_lbl_item = CType(e.Row.FindControl("lbl_item"), Label)
            ' The label's last ";"-separated segment is cut to 20 characters and kept whole in the
            ' tooltip; "A;B;" followed by 30 characters shows "A;B;" plus the first 20, and text
            ' without ";" is cut as a single segment.
            Dim itemCompleto = t_lbl_item.Text.Split(";")
            If itemCompleto(t_lbl_item.Text.Split(";").Length - 1).Length > 20 Then
                t_lbl_item.ToolTip = t_lbl_item.Text.Split(";")(t_lbl_item.Text.Split(";").Length - 1)
                t_lbl_item.Text = t_lbl_item.Text.Substring(0, t_lbl_item.Text.LastIndexOf(";") + 1) + Strings.Left(t_lbl_item.Text.Split(";")(t_lbl_item.Text.Split(";").Length - 1), 20)
            End If
        End If
    End Sub

    ''' <summary>
    ''' It only hides columns, so for a role that may see them the chosen columns stay as they are.
    ''' </summary>
    Private Sub s_permisoVerCostosYValores()
        Dim t_obj_segudidad As New samm_logica.Seguridad
        t_obj_segudidad.s_setPermisos(f_str_rolActual())
        'permisos de verValores y verCosto
        If Not t_obj_segudidad.f_bol_tienePermisoItemDocumento(CType(m_obj_documento.a_int_id_tipodocumento, samm_logica.enu_tipoDocumento), "verCosto") Then
            ' Without verCosto grid columns 7 and 8 are hidden; without verValores, columns 5 and
            ' 6.
            grd_items.Columns(INT_COLUMNA_COSTOEJE).Visible = False
            grd_items.Columns(INT_COLUMNA_COSTOPLA).Visible = False
        End If

        If Not t_obj_segudidad.f_bol_tienePermisoItemDocumento(CType(m_obj_documento.a_int_id_tipodocumento, samm_logica.enu_tipoDocumento), "verValores") Then
            grd_items.Columns(INT_COLUMNA_VALOREJE).Visible = False
            grd_items.Columns(INT_COLUMNA_VALORPLA).Visible = False
        End If
        
    End Sub
    Protected Sub bti_aceptar_Click(sender As Object, e As Web.UI.ImageClickEventArgs) Handles bti_aceptar.Click
        Dim t_lst_strLectura As New List(Of String)
        ' Looks entries up by value, not index, because s_mostrarCheck removed default-hidden
        ' entries and shifted indices; columns that are unchecked or have no entry are hidden, and
        ' the last two columns are not touched.
        For intCol = 0 To grd_items.Columns.Count - 3
            Dim t_list_temp = chbValores.Items.FindByValue(intCol)
            If t_list_temp IsNot Nothing AndAlso t_list_temp.Selected Then
                grd_items.Columns(intCol).Visible = True
                t_lst_strLectura.Add(t_list_temp.Value)

            Else
                grd_items.Columns(intCol).Visible = False
            End If
        Next
        ' With nothing checked, columns from 0 up to the current checklist count inclusive are
        ' shown instead, and an empty string is saved, which s_mostrarCheck later reads as no
        ' preference and answers with the defaults.
        If t_lst_strLectura.Count = 0 Then
            For intCol = 0 To chbValores.Items.Count
                grd_items.Columns(intCol).Visible = True
            Next

        End If
        ' m_obj_documento is a plain field and holds nothing on a postback unless s_enlazar ran,
        ' so the document is reloaded before the permission check reads its type.
        m_obj_documento = New capadatos.samm_datos.doc_documento(a_int_idRegistro, f_int_usuarioActual)
        s_permisoVerCostosYValores()
        'guardar preferencia
        'this url
        Dim t_str_url() As String = System.Web.HttpContext.Current.Request.Url.AbsolutePath.Split("/")
        Dim t_str_url_s() As String = t_str_url(t_str_url.Length - 1).Split(".")
        Dim t_str_llave = samm_logica.enu_preferencias.p_det_columnas.ToString() & "_" & t_str_url_s(0)
        ' Saves the checked values as a comma list, such as "0,2,4", under the same page key that
        ' s_mostrarCheck reads.
        s_guardarPreferencia(t_str_llave, String.Join(",", t_lst_strLectura.ToArray))
        Page.Session("preferencias") = Nothing
    End Sub
End Class
