' Lets a user find documents to close or change state in bulk, then passes the checked ones on to
' the page that hosts it. A subtype, a state, date ranges, a client and an optional branch
' together build a filter string. That string drives a data query whose rows are bound to grd_ot.
' The same control behaves differently when it sits on the mass state-change page, which it
' detects by the page's class name. Checked document ids are kept across paging in a ViewState
' string and sent out through the seleccionar event as "ids|stateId".
Imports capadatos.samm_datos
Imports samm_web.web
Imports samm_controles
Imports samcore.Miscelanea
Imports samm_logica
Imports AjaxControlToolkit

Partial Class controles_doc_buscarDocumentos
    Inherits Componente

    ''' <summary>
    ''' Rows per page for grd_ot, kept in ViewState so it survives postbacks. An unset ViewState
    ''' entry converts to 0, which s_inicializarControles replaces with the grid's PageSize.
    ''' </summary>
    Private Property m_int_paginacionActual() As Integer
        Get
            Return ViewState("m_int_paginacionActual")
        End Get
        Set(ByVal value As Integer)
            ViewState("m_int_paginacionActual") = value
        End Set
    End Property

    ''' <summary>
    ''' Comma-separated ids of the checked documents, for example "12,15,40", kept in ViewState
    ''' across postbacks so checks survive paging. s_enlazar resets it to empty on every call, and
    ''' s_siguienteTab rebuilds it before sending.
    ''' </summary>
    Private Property m_str_idDocumentos() As String
        Get
            Return ViewState("m_str_idDocumentos")
        End Get
        Set(ByVal value As String)
            ViewState("m_str_idDocumentos") = value
        End Set
    End Property

    ''' <summary>
    ''' Id of the state with code CER for the selected document type. f_str_filtroEstados sets it
    ''' outside the mass state-change page, and s_siguienteTab appends it after a "|" to the payload
    ''' it sends.
    ''' </summary>
    Public Property a_int_idEstado() As Integer
        Get
            Return ViewState("a_int_idEstado")
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_idEstado") = value
        End Set
    End Property

    ''' <summary>
    ''' Raised only by s_siguienteTab. The event args are a CommandEventArgs with command name
    ''' "siguiente" and the argument "ids|stateId".
    ''' </summary>
    Public Event seleccionar As System.EventHandler

    ''' <summary>
    ''' Entry point for the host. The state picker and grid setup must happen before the first bind,
    ''' because later steps read bus_estados and grd_ot.Visible.
    ''' </summary>
    Public Overrides Sub s_enlazar(ByVal p_id As Integer)
        MyBase.s_enlazar(p_id)

        ' Page.ToString returns the compiled page class name, so this test is true only when the
        ' control is hosted on the mass state-change page. There the grid stays hidden until the
        ' accept button is pressed, and a state must be chosen.
        If Me.Page.ToString.Equals("ASP.forms_doc_cambioestadomasivodocumentos_aspx") Then
            bus_estados.a_bln_obligatorio = True
            grd_ot.Visible = False
        End If

        ' Labels, the page-size list and the first query run only on the first request. On
        ' postbacks the event handlers drive refiltering.
        If Not IsPostBack Then
            s_inicializarControles()
            s_efectuarFiltroenTabla()
        End If
        m_str_idDocumentos = ""
    End Sub

#Region "Metodos"

    Private Sub s_inicializarControles()
        lbl_subtipo_documento.Text = Resources.res_metadata.doc_evaluacion_id_subtipodocumento
        lbl_fecha_fh.Text = Resources.res_metadata.doc_documento_fecha_fh
        lbl_fechaSugerida_fh.Text = Resources.res_metadata.doc_documento_fechasugerida_fh
        lbl_id_tercero_cliente.Text = Resources.res_metadata.doc_documento_id_tercero_cliente
        lbl_estados.Text = Resources.res_metadata.doc_estadotipodocumento_estadotipodocumento
        lbl_fecha_fh_busA.Text = Resources.res_controles.a
        lbl_fecha_fh_busDesde.Text = Resources.res_controles.desde
        lbl_fechaSugerida_fh_busA.Text = Resources.res_controles.a
        lbl_fechaSugerida_fh_busDesde.Text = Resources.res_controles.desde
        lbl_id_tercero_sucursal.Text = Resources.res_controles.sucursales
        chb_seleccionarTODO.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_controles", "seleccionarTODO")
        hyp_OT.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_tituloPagina", "cierreMasivoOT")
        lbl_cerrarCotizacion.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "noAprobarCotizacionesMasivamente")
        hyp_OT.NavigateUrl = "../../forms/doc/cierreMasivoOt.aspx?"
        hyp_OT.Visible = False
        lbl_cerrarCotizacion.Visible = False

        ' When the subtype search text changes, the client script deshabilitarBoton receives the
        ' textbox and accept-button client ids. It is expected to disable the button until a valid
        ' subtype is picked. The trailing "return false;" stops the default change handling.
        CType(bus_subtipo_documento.FindControl("txt_busqueda"), TextBox).Attributes("onchange") = "javascript:deshabilitarBoton('" + CType(bus_subtipo_documento.FindControl("txt_busqueda"), TextBox).ClientID + "','" + bti_aceptar.ClientID + "'); return false;"

        ' A ViewState value that was never set reads back as 0, so the grid's own PageSize becomes
        ' the default option.
        If m_int_paginacionActual <= 0 Then
            m_int_paginacionActual = grd_ot.PageSize
        End If

        ' Page-size options. The first entry has value "-1" and only acts as a prompt. The second
        ' repeats the current size, and fixed sizes follow.
        drpnum.Items.Clear()
        drpnum.Items.Add(New ListItem(Resources.res_etiquetas.ver, "-1"))
        drpnum.Items.Add(New ListItem(CStr(m_int_paginacionActual), CStr(m_int_paginacionActual)))
        drpnum.Items.Add(New ListItem("50", "50"))
        drpnum.Items.Add(New ListItem("100", "100"))
        drpnum.Items.Add(New ListItem("500", "500"))
    End Sub

    ''' <summary>
    ''' Restricts the state picker to the states that fit the selected subtype, and returns a filter
    ''' fragment over state ids. With no subtype it returns "1=2", a condition that matches no rows.
    ''' </summary>
    Private Function f_str_filtroEstados() As String
        If bus_subtipo_documento.ValorSeleccionado > 0 Then
            Dim l_str_filtro As String
            ' Looks up the parent document type of the chosen subtype. Rows(0) assumes the subtype
            ' id exists in the table.
            Dim l_int_idTipoDocumento As Integer = doc_subtipoDocumento.f_dttdoc_subtipoDocumentos("id=" & bus_subtipo_documento.ValorSeleccionado, "", "id_tipoDocumento", f_str_empresaActual()).Rows(0).Item("id_tipoDocumento")
            Dim l_dtt_estados As DataTable

            If Me.Page.ToString.Equals("ASP.forms_doc_cambioestadomasivodocumentos_aspx") Then
                l_dtt_estados = Documento.f_dtt_estadosDocumentoActual(a_int_idRegistro, f_int_usuarioActual(), f_str_empresaActual("doc_estadoTipoDocumento_subtipodocumento"), CInt(f_str_rolActual()))
                ' On the mass state-change page the picker lists the type's states except those
                ' with codes CAN and CER. The returned "1=2" is not used by f_str_filtro in that
                ' branch.
                bus_estados.a_str_filtros = "id_tipoDocumento=" & l_int_idTipoDocumento.ToString + "and Not( estadotipodocumento_codigo= 'CAN' or estadotipodocumento_codigo= 'CER')"
                bus_estados.s_enlazar()
                l_str_filtro = "1=2"

            Else

                'aca se buscan los documentos a cerrar
                If (l_int_idTipoDocumento = 2) Then
                    ' Type 2 shows the link to the mass work-order closing page. f_str_filtro
                    ' later returns "1=2" for type 2, so the link is the only way forward for that
                    ' type.
                    hyp_OT.Visible = True
                Else
                    hyp_OT.Visible = False
                End If
                If l_int_idTipoDocumento = 4 Then
                    ' Stores the CER state of this type in a_int_idEstado, then asks which states
                    ' the current user may close from.
                    a_int_idEstado = Documento.f_int_estadoDocumento("CER", l_int_idTipoDocumento, f_str_empresaActual("doc_estadoTipoDocumento"))
                    l_dtt_estados = Documento.f_dtt_estadosDisponiblesParaCerrar(a_int_idEstado, f_int_usuarioActual(), f_str_empresaActual("doc_estadoTipoDocumento_subtipodocumento"))
                Else
                    a_int_idEstado = Documento.f_int_estadoDocumento("CER", l_int_idTipoDocumento, f_str_empresaActual("doc_estadoTipoDocumento"))
                    l_dtt_estados = Documento.f_dtt_estadosDisponiblesParaCerrar(a_int_idEstado, f_int_usuarioActual(), f_str_empresaActual("doc_estadoTipoDocumento_subtipodocumento"))
                End If

                If l_dtt_estados.Rows.Count > 0 Then
                    ' Both the picker filter and the returned fragment list the allowed state ids.
                    ' For example, ids 3 and 5 give "id in (3,5)".
                    bus_estados.a_str_filtros = "id in (" & samm_logica.Miscelanea.f_str_campoToComas(l_dtt_estados, "id", ",") & ")"
                    bus_estados.s_enlazar()
                    l_str_filtro = "id in (" & samm_logica.Miscelanea.f_str_campoToComas(l_dtt_estados, "id", ",") & ")"

                Else
                    ' With no closable states the picker is left unfiltered, but the empty return
                    ' makes f_str_filtro add " and 1=2", so the grid shows nothing.
                    bus_estados.a_str_filtros = ""
                    bus_estados.s_enlazar()
                    l_str_filtro = ""

                End If
            End If

            Return l_str_filtro

        Else
            Return "1=2"
        End If

    End Function
#End Region

#Region "Eventos"

    ''' <summary>
    ''' la logica del bti_aceptar lo que hace basicamente es buscar los registros necesarios del data source
    ''' </summary>
    Protected Sub bti_aceptar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_aceptar.Click
        ' On the mass state-change page the grid starts hidden in s_enlazar, and pressing accept
        ' reveals it before the search runs.
        If Me.Page.ToString.Equals("ASP.forms_doc_cambioestadomasivodocumentos_aspx") Then
            grd_ot.Visible = True
        End If
        s_efectuarFiltroenTabla()
    End Sub


    Protected Sub bti_siguiente_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_siguiente.Click

        s_siguienteTab()
    End Sub


    ''' <summary>
    ''' Queries with the current filter, binds the grid, wires the header checkbox and restores
    ''' earlier checks. Nothing happens until a subtype is chosen.
    ''' </summary>
    Private Sub s_efectuarFiltroenTabla()
        If bus_subtipo_documento.ValorSeleccionado > 0 Then
            Dim l_dtt_resultados As DataTable = f_dtt_resulados()
            grd_ot.DataSource = l_dtt_resultados
            grd_ot.DataBind()
            If l_dtt_resultados.Rows.Count > 0 Then
                ' The header checkbox gets the row count of the current grid page. For example, 20
                ' rows give "s_checkTodo(this,20);". HeaderRow is only touched when rows exist.
                CType(grd_ot.HeaderRow.FindControl("chb_seleccionar"), CheckBox).Attributes("onclick") = "s_checkTodo(this," & grd_ot.Rows.Count & ");"
            End If

            ' Must follow DataBind, because it sets checkboxes on the rows that were just created.
            s_enlazarSeleccionados()
        End If
    End Sub

    ''' <summary>
    ''' Runs the document query with f_str_filtro, then narrows it by branch, and shows the row
    ''' count in lbl_numeroREG. It is also called from f_str_DocumentosSeleccionados to collect
    ''' every result when "select all" is checked.
    ''' </summary>
    Public Function f_dtt_resulados() As DataTable
        Dim l_dtt_datasource As DataTable
        Dim l_str_filtro As String = f_str_filtro()

        'Tomamos los datos del datasource
        l_dtt_datasource = doc_documento.f_dttdoc_documentos(l_str_filtro, "", "id,prefijo,documento_numero,fecha_fh,doc_subtipoDocumento_id_tipoDocumento as id_tipoDocumento,documento", f_str_empresaActual("doc_documento"))
        Dim l_int_numeroRegistros As Integer = 0

        l_dtt_datasource = f_dtt_consultaSucursales(l_dtt_datasource)

        If l_dtt_datasource.Rows.Count > 0 Then
            ' Compute counts the non-null ids over all rows. For example, 37 rows produce the
            ' label text "…:37".
            l_int_numeroRegistros = l_dtt_datasource.Compute("count(id)", "1=1")
        End If
        lbl_numeroREG.Text = samm_web.web.f_str_textoDesdeArchivoRecurso("res_etiquetas", "numeroresultados") + ":" + l_int_numeroRegistros.ToString

        f_dtt_resulados = l_dtt_datasource
    End Function

    ''' <summary>
    ''' recibe una datatable de documentos y la devuelve filtrada por la sucursal seleccionada
    ''' </summary>
    Public Function f_dtt_consultaSucursales(ByVal t_dtt_documentos As DataTable) As DataTable
        ' Only acts when a branch is chosen and there are documents to narrow. Otherwise the input
        ' table is returned unchanged.
        If bus_tercero_sucursal.ValorSeleccionado > 0 And t_dtt_documentos.Rows.Count > 0 Then
            Dim l_doc_subtipodocumento As New doc_subtipoDocumento(bus_subtipo_documento.ValorSeleccionado, f_int_clienteAutenticado())
            Dim l_dtt_documentos As DataTable = Nothing
            ' Each document type has its own table with an id_sucursal column. The query keeps the
            ' given ids that belong to the chosen branch, and aliases columns to the same shape as
            ' the base query so grd_ot binds either result the same way. Types outside 1–7 skip
            ' branch filtering.
            Select Case l_doc_subtipodocumento.a_int_id_tipoDocumento
                Case 1 ' solicitud
                    l_dtt_documentos = doc_documento_solicitud.f_dttdoc_documento_solicitudes("id in (" & f_str_campoToComas(t_dtt_documentos, "id") & ") and id_sucursal=" & bus_tercero_sucursal.ValorSeleccionado, "", "id,doc_documento_solicitud_doc_subtipoDocumento_prefijo prefijo,doc_documento_solicitud_documento_numero documento_numero,doc_documento_solicitud_fecha_fh fecha_fh,doc_documento_solicitud_doc_subtipoDocumento_id_tipoDocumento as id_tipoDocumento,[documento.solicitud] documento", f_str_empresaActual("doc_documento"))
                Case 4 ' cotizacion
                    l_dtt_documentos = doc_documento_cotizacion.f_dttdoc_documento_cotizaciones("id in (" & f_str_campoToComas(t_dtt_documentos, "id") & ") and id_sucursal=" & bus_tercero_sucursal.ValorSeleccionado, "", "id,doc_documento_cotizacion_doc_subtipoDocumento_prefijo prefijo,doc_documento_cotizacion_documento_numero documento_numero,doc_documento_cotizacion_fecha_fh fecha_fh,doc_documento_cotizacion_doc_subtipoDocumento_id_tipoDocumento as id_tipoDocumento,[documento.cotizacion] documento", f_str_empresaActual("doc_documento"))
                Case 5 ' entrada
                    l_dtt_documentos = doc_documento_entrada.f_dttdoc_documento_entradas("id in (" & f_str_campoToComas(t_dtt_documentos, "id") & ") and id_sucursal=" & bus_tercero_sucursal.ValorSeleccionado, "", "id,doc_documento_entrada_doc_subtipoDocumento_prefijo prefijo,doc_documento_entrada_documento_numero documento_numero,doc_documento_entrada_fecha_fh fecha_fh,doc_documento_entrada_id_subtipoDocumento as id_tipoDocumento,[documento.entrada] documento", f_str_empresaActual("doc_documento"))
                Case 7 ' orden de compra
                    l_dtt_documentos = doc_documento_ordenCompra.f_dttdoc_documento_ordenCompras("id in (" & f_str_campoToComas(t_dtt_documentos, "id") & ") and id_sucursal=" & bus_tercero_sucursal.ValorSeleccionado, "", "id,doc_documento_ordenCompra_doc_subtipoDocumento_prefijo prefijo,doc_documento_ordenCompra_documento_numero documento_numero,doc_documento_ordenCompra_fecha_fh fecha_fh,doc_documento_ordenCompra_id_subtipoDocumento as id_tipoDocumento,[documento.ordenCompra] documento", f_str_empresaActual("doc_documento"))
                Case 2 ' orden de trabajo
                    l_dtt_documentos = doc_documento_ot.f_dttdoc_documento_otes("id in (" & f_str_campoToComas(t_dtt_documentos, "id") & ") and id_sucursal=" & bus_tercero_sucursal.ValorSeleccionado, "", "id,doc_documento_ot_doc_subtipoDocumento_prefijo prefijo,doc_documento_ot_documento_numero documento_numero,doc_documento_ot_fecha_fh fecha_fh,doc_documento_ot_id_subtipoDocumento as id_tipoDocumento,[documento.ot] documento", f_str_empresaActual("doc_documento"))
                Case 3 ' requisicion
                    l_dtt_documentos = doc_documento_requisicion.f_dttdoc_documento_requisiciones("id in (" & f_str_campoToComas(t_dtt_documentos, "id") & ") and id_sucursal=" & bus_tercero_sucursal.ValorSeleccionado, "", "id,doc_documento_requisicion_doc_subtipoDocumento_prefijo prefijo,doc_documento_requisicion_documento_numero documento_numero,doc_documento_requisicion_fecha_fh fecha_fh,doc_documento_requisicion_id_subtipoDocumento as id_tipoDocumento,[documento.requisicion] documento", f_str_empresaActual("doc_documento"))
                Case 6 ' salida
                    l_dtt_documentos = doc_documento_salida.f_dttdoc_documento_salidas("id in (" & f_str_campoToComas(t_dtt_documentos, "id") & ") and id_sucursal=" & bus_tercero_sucursal.ValorSeleccionado, "", "id,doc_documento_salida_doc_subtipoDocumento_prefijo prefijo,doc_documento_salida_documento_numero documento_numero,doc_documento_salida_fecha_fh fecha_fh,doc_documento_salida_id_subtipoDocumento as id_tipoDocumento,[documento.salida] documento", f_str_empresaActual("doc_documento"))
                Case Else
                    l_dtt_documentos = t_dtt_documentos
            End Select
            f_dtt_consultaSucursales = l_dtt_documentos
        Else
            f_dtt_consultaSucursales = t_dtt_documentos
        End If
    End Function

    ''' <summary>
    ''' Rechecks grid rows whose lbl_id text appears in m_str_idDocumentos. In VB an empty string
    ''' equals Nothing, so an empty list skips the loop.
    ''' </summary>
    Private Sub s_enlazarSeleccionados()
        If Not m_str_idDocumentos = Nothing Then
            For Each row As GridViewRow In grd_ot.Rows
                Dim l_che_seleccionar As CheckBox
                l_che_seleccionar = (CType(row.FindControl("chb_seleccionar"), CheckBox))
                Dim l_lbl_id As Label = CType(row.FindControl("lbl_id"), Label)
                ' Matching compares whole tokens. For example, with "12,15" the row "15" is
                ' checked but "1" is not.
                For Each l_str_docSelec As String In m_str_idDocumentos.Split(","c)
                    If l_str_docSelec = l_lbl_id.Text Then
                        l_che_seleccionar.Checked = True
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds the filter string for the document query. It starts from "1=1" so that each clause
    ''' can be appended with " and ". Returning "1=2" yields an empty grid.
    ''' </summary>
    Private Function f_str_filtro() As String
        Dim l_str_filtro As String = "1=1"
        Dim l_str_filtroEstados As String = ""
        Dim l_doc_subtipoDoc As New doc_subtipoDocumento(bus_subtipo_documento.ValorSeleccionado, -1)
        Dim l_str_pagina As String
        l_str_pagina = Me.Page.ToString

        If l_str_pagina.Equals("ASP.forms_doc_cambioestadomasivodocumentos_aspx") Then

            ' On the mass state-change page this call only refreshes the state picker. Its return
            ' value is ignored, and the state condition comes from bus_estados alone.
            f_str_filtroEstados()
            hyp_OT.NavigateUrl = "../../forms/doc/cambiarestadoMasivoOt.aspx?"
            If bus_subtipo_documento.ValorSeleccionado > 0 Then
                l_str_filtro += " and [id_subtipoDocumento] =" & bus_subtipo_documento.ValorSeleccionado
            End If
            If bus_estados.ValorSeleccionado > 0 Then
                l_str_filtro += " and [id_estadoTipoDocumento] =" & bus_estados.ValorSeleccionado
            End If
            If Not fec_fecha_fh.Texto = "" Then
                ' Each date bound is added only when its box has text, and is formatted by
                ' formatoBD for the database. For example, only a "from" date gives "1=1 and
                ' [fecha_fh] >= <date>".
                l_str_filtro += " and [fecha_fh] >= " & capadatos.samm_datos.formatoBD.f_str_fechaBD_hora(fec_fecha_fh.FechaSeleccionada)
            End If
            If Not fec_fecha_fh_bus.Texto = "" Then
                l_str_filtro += " and [fecha_fh] <= " & capadatos.samm_datos.formatoBD.f_str_fechaBD_hora(fec_fecha_fh_bus.FechaSeleccionada)
            End If
            If Not fec_fechaSugerida_fh.Texto = "" Then
                l_str_filtro += " and [fechaSugerida_fh] >= " & capadatos.samm_datos.formatoBD.f_str_fechaBD_hora(fec_fechaSugerida_fh.FechaSeleccionada)
            End If
            If Not fec_fechaSugerida_fh_bus.Texto = "" Then
                l_str_filtro += " and [fechaSugerida_fh] <= " & capadatos.samm_datos.formatoBD.f_str_fechaBD_hora(fec_fechaSugerida_fh_bus.FechaSeleccionada)
            End If
            If bus_tercero_cliente.ValorSeleccionado > 0 Then
                l_str_filtro += " and [id_tercero_cliente] =" & bus_tercero_cliente.ValorSeleccionado
            End If

            Return l_str_filtro

        ElseIf l_doc_subtipoDoc.a_int_id_tipoDocumento = 2 Or l_doc_subtipoDoc.a_int_id_tipoDocumento = 4 And Documento.f_bol_esPreliquidacion(l_doc_subtipoDoc, f_str_empresaActual("gen_config")) = False Then
            hyp_OT.Visible = (l_doc_subtipoDoc.a_int_id_tipoDocumento = 2)
            If l_doc_subtipoDoc.a_int_id_tipoDocumento = 4 Then
                lbl_cerrarCotizacion.Visible = True
            End If

            Return "1=2"
        Else

            lbl_cerrarCotizacion.Visible = False

            ' The state fragment decides the other paths. "1=2" means no subtype was chosen, an
            ' empty string means no closable states, and otherwise it looks like "id in (3,5)".
            l_str_filtroEstados = f_str_filtroEstados()

            If l_str_filtroEstados = "1=2" Then
                Return "1=2"
            Else
                If l_str_filtroEstados <> "" Then
                    ' Substring(6) drops "id in " from the fragment. For example, "id in (3,5)"
                    ' becomes "(3,5)", which gives " and [id_estadoTipoDocumento] in (3,5)".
                    l_str_filtro += " and [id_estadoTipoDocumento] in " & l_str_filtroEstados.Substring(6)
                Else
                    l_str_filtro += " and 1=2"
                End If
                If bus_subtipo_documento.ValorSeleccionado > 0 Then
                    l_str_filtro += " and [id_subtipoDocumento] =" & bus_subtipo_documento.ValorSeleccionado
                End If
                ' A state chosen in the picker narrows the result further within the allowed list.
                If bus_estados.ValorSeleccionado > 0 Then
                    l_str_filtro += " and [id_estadoTipoDocumento] =" & bus_estados.ValorSeleccionado
                End If
                If Not fec_fecha_fh.Texto = "" Then
                    l_str_filtro += " and [fecha_fh] >= " & capadatos.samm_datos.formatoBD.f_str_fechaBD_hora(fec_fecha_fh.FechaSeleccionada)
                End If
                If Not fec_fecha_fh_bus.Texto = "" Then
                    l_str_filtro += " and [fecha_fh] <= " & capadatos.samm_datos.formatoBD.f_str_fechaBD_hora(fec_fecha_fh_bus.FechaSeleccionada)
                End If
                If Not fec_fechaSugerida_fh.Texto = "" Then
                    l_str_filtro += " and [fechaSugerida_fh] >= " & capadatos.samm_datos.formatoBD.f_str_fechaBD_hora(fec_fechaSugerida_fh.FechaSeleccionada)
                End If
                If Not fec_fechaSugerida_fh_bus.Texto = "" Then
                    l_str_filtro += " and [fechaSugerida_fh] <= " & capadatos.samm_datos.formatoBD.f_str_fechaBD_hora(fec_fechaSugerida_fh_bus.FechaSeleccionada)
                End If
                If bus_tercero_cliente.ValorSeleccionado > 0 Then
                    l_str_filtro += " and [id_tercero_cliente] =" & bus_tercero_cliente.ValorSeleccionado
                End If

                Return l_str_filtro
            End If
        End If

    End Function

    ''' <summary>
    ''' Checked ids on the current page are merged into m_str_idDocumentos before rebinding. This
    ''' order matters, because DataBind replaces the rows whose checkboxes hold those checks.
    ''' </summary>
    Protected Sub grd_ot_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grd_ot.PageIndexChanging
        grd_ot.PageIndex = e.NewPageIndex
        s_actualizarDocumentosSeleccionados()
        s_efectuarFiltroenTabla()
    End Sub

    ''' <summary>
    ''' Removes ids that are checked on the current page from m_str_idDocumentos by rebuilding the
    ''' list without them. It does nothing when nothing is checked or "select all" is on.
    ''' </summary>
    Private Sub s_actualizarDocumentosDeseleccionados()
        Dim l_str_docsActual As String = f_str_DocumentosSeleccionados(True)
        Dim l_str_idDocumentosNuevo As String = ""
        If l_str_docsActual = "" Or chb_seleccionarTODO.Checked Then
        Else
            For Each l_str_doc As String In l_str_docsActual.Split(","c)
                Dim l_existeDoc As Boolean = False
                ' A token is found when it starts the list, ends it, or sits between commas. For
                ' example, "15" is found in "12,15,40".
                If m_str_idDocumentos.StartsWith(l_str_doc & ",") OrElse m_str_idDocumentos.EndsWith("," & l_str_doc) Then
                    l_existeDoc = True
                Else
                    If m_str_idDocumentos.Contains("," & l_str_doc & ",") Then
                        l_existeDoc = True
                    End If
                End If

                If l_existeDoc = True Then
                    For Each l_doc As String In m_str_idDocumentos.Split(","c)
                        If l_str_doc <> l_doc Then
                            l_str_idDocumentosNuevo += "," & l_doc
                        End If
                    Next
                    If Not l_str_idDocumentosNuevo = "" Then
                        m_str_idDocumentos = l_str_idDocumentosNuevo.Substring(1)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Appends each checked id not already found in m_str_idDocumentos. For example, a list "12"
    ''' with checks 15 and 40 becomes "12,15,40".
    ''' </summary>
    Private Sub s_actualizarDocumentosSeleccionados()
        Dim l_str_docsActual As String = f_str_DocumentosSeleccionados(True)
        If l_str_docsActual = "" Then
        Else
            For Each l_str_doc As String In l_str_docsActual.Split(","c)
                Dim l_existeDoc As Boolean = False
                If m_str_idDocumentos.StartsWith(l_str_doc & ",") OrElse m_str_idDocumentos.EndsWith("," & l_str_doc) Then
                    l_existeDoc = True
                Else
                    If m_str_idDocumentos.Contains("," & l_str_doc & ",") Then
                        l_existeDoc = True
                    End If
                End If

                If l_existeDoc = False Then
                    ' The first id is added without a leading comma, so the list never starts with
                    ' ",".
                    If m_str_idDocumentos = "" Then
                        m_str_idDocumentos = l_str_doc
                    Else
                        m_str_idDocumentos += "," & l_str_doc
                    End If
                End If
            Next
        End If
    End Sub

#End Region

#Region "Evento RaisePostBackData"

    ''' <summary>
    ''' Clears the stored list, collects the currently checked ids, and appends the CER state id.
    ''' For example, checks on 12 and 15 with state 7 send "12,15|7". Only the current page's
    ''' checks, or every result when "select all" is on, are sent.
    ''' </summary>
    Private Sub s_siguienteTab()
        m_str_idDocumentos = ""
        s_actualizarDocumentosSeleccionados()
        m_str_idDocumentos += "|" & CStr(a_int_idEstado)
        RaiseEvent seleccionar(Me, New CommandEventArgs("siguiente", m_str_idDocumentos))
    End Sub

    ''' <summary>
    ''' Returns the ids of checked rows (True) or unchecked rows (False) on the current grid page as
    ''' a comma list. With "select all" checked and True, it reruns the query and returns every
    ''' result id, including rows on other pages.
    ''' </summary>
    Private Function f_str_DocumentosSeleccionados(ByVal p_bol_seleccionados As Boolean) As String
        Dim l_str_docsSelec As String = ""
        Dim l_che_seleccionado As CheckBox
        Dim l_lbl_id As Label
        If chb_seleccionarTODO.Checked AndAlso p_bol_seleccionados Then
            Dim l_dtt_resultados As DataTable = f_dtt_resulados()
            For Each l_dtr_row As DataRow In l_dtt_resultados.Rows
                ' Each id gets a leading comma. The Substring(1) at the end removes the first one,
                ' so ",3,8" becomes "3,8".
                l_str_docsSelec &= "," & l_dtr_row.Item("id")
            Next
        Else
            For Each row As GridViewRow In grd_ot.Rows
                l_che_seleccionado = (CType(row.FindControl("chb_seleccionar"), CheckBox))
                l_lbl_id = (CType(row.FindControl("lbl_id"), Label))
                If p_bol_seleccionados Then
                    If l_che_seleccionado.Checked Then
                        l_str_docsSelec += "," & l_lbl_id.Text
                    End If
                Else
                    If Not l_che_seleccionado.Checked Then
                        l_str_docsSelec += "," & l_lbl_id.Text
                    End If
                End If
            Next
        End If

        If l_str_docsSelec = "" Then
            Return ""
        Else
            Return l_str_docsSelec.Substring(1)
        End If
    End Function

#End Region

#Region "Evento SelectedIndexChanged"
    ''' <summary>
    ''' Shows the branch picker for document types 1 through 7 and hides it for any other type. It
    ''' then rebinds the picker and refreshes the grid for the new subtype.
    ''' </summary>
    Protected Sub bus_subtipo_documento_seleccionar(ByVal sender As Object, ByVal e As System.EventArgs) Handles bus_subtipo_documento.seleccionar
        If bus_subtipo_documento.ValorSeleccionado > 0 Then
            Dim l_doc_subtipodocumento As New doc_subtipoDocumento(bus_subtipo_documento.ValorSeleccionado, f_int_clienteAutenticado())
            Select Case l_doc_subtipodocumento.a_int_id_tipoDocumento
                Case 1 ' solicitud
                    lbl_id_tercero_sucursal.Visible = True
                    bus_tercero_sucursal.Visible = True
                Case 4 ' cotizacion
                    lbl_id_tercero_sucursal.Visible = True
                    bus_tercero_sucursal.Visible = True
                Case 5 ' entrada
                    lbl_id_tercero_sucursal.Visible = True
                    bus_tercero_sucursal.Visible = True
                Case 7 ' orden de compra
                    lbl_id_tercero_sucursal.Visible = True
                    bus_tercero_sucursal.Visible = True
                Case 2 ' orden de trabajo
                    lbl_id_tercero_sucursal.Visible = True
                    bus_tercero_sucursal.Visible = True
                Case 3 ' requisicion
                    lbl_id_tercero_sucursal.Visible = True
                    bus_tercero_sucursal.Visible = True
                Case 6 ' salida
                    lbl_id_tercero_sucursal.Visible = True
                    bus_tercero_sucursal.Visible = True
                Case Else
                    lbl_id_tercero_sucursal.Visible = False
                    bus_tercero_sucursal.Visible = False
            End Select
            ' The picker is rebound even when it has just been hidden, so its state matches the
            ' current subtype.
            bus_tercero_sucursal.s_enlazar()
        End If
        s_efectuarFiltroenTabla()
    End Sub

    ''' <summary>
    ''' A positive value enables paging with that page size. The "-1" prompt entry matches neither
    ''' branch, so paging is left as it was and only the refilter runs.
    ''' </summary>
    Protected Sub drpnum_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpnum.SelectedIndexChanged
        If drpnum.SelectedValue > 0 Then
            grd_ot.PageSize = CInt(drpnum.SelectedValue)
            grd_ot.AllowPaging = True
        ElseIf drpnum.SelectedValue = 0 Then
            grd_ot.AllowPaging = False
        End If

        s_efectuarFiltroenTabla()
    End Sub

    Protected Sub bus_tercero_cliente_seleccionar(ByVal sender As Object, ByVal e As System.EventArgs) Handles bus_tercero_cliente.seleccionar
        ' Limits the branch picker to branches of the chosen client. For example, client 9 gives "
        ' id_tercero = 9".
        bus_tercero_sucursal.a_str_filtros = " id_tercero = " & bus_tercero_cliente.ValorSeleccionado
        bus_tercero_sucursal.s_enlazar()
    End Sub
#End Region

End Class
