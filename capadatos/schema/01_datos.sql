-- Schema of the data layer (PostgreSQL). Given SQL is SQL Server's; the bridge here: lower-case
-- names, dotted names quoted, flags as integer, and "+" joining text.
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);

-- Every table carries: id serial primary key, active integer default 1, eid integer (company),
-- licencia text, id_usuario integer.
CREATE TABLE IF NOT EXISTS gen_moneda (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  abreviatura text);
CREATE TABLE IF NOT EXISTS ter_tercero (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  tercero text);
CREATE TABLE IF NOT EXISTS ter_sucursal (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  sucursal text, id_tercero integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS doc_tipodocumento (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  tipodocumento text, tipodocumento_codigo text);
CREATE TABLE IF NOT EXISTS doc_subtipodocumento (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  subtipodocumento text, prefijo text, id_tipodocumento integer DEFAULT 0,
  mostrarvaloresejecutados integer DEFAULT 1, verincoterm integer DEFAULT 1);
CREATE TABLE IF NOT EXISTS doc_estadotipodocumento (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  estadotipodocumento text, estadotipodocumento_codigo text, id_tipodocumento integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS doc_estadotipodocumento_subtipodocumento (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_subtipodocumento integer DEFAULT 0, id_estadotipodocumento integer DEFAULT 0,
  id_estadotipodocumento_siguiente integer DEFAULT 0, id_perfil integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS doc_documento (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  documento text, prefijo text, documento_numero integer DEFAULT 0,
  id_tipodocumento integer DEFAULT 0, id_subtipodocumento integer DEFAULT 0, id_estadotipodocumento integer DEFAULT 0,
  id_moneda integer DEFAULT 0, id_tercero_cliente integer DEFAULT 0, fecha_fh timestamp, fechasugerida_fh timestamp,
  totalplaneado numeric DEFAULT 0, costoplaneado numeric DEFAULT 0, total numeric DEFAULT 0, costo numeric DEFAULT 0,
  ivaplaneado numeric DEFAULT 0);
CREATE TABLE IF NOT EXISTS "doc_documento.solicitud" (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  "documento.solicitud" text, id_sucursal integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS "doc_documento.cotizacion" (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  "documento.cotizacion" text, id_sucursal integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS "doc_documento.entrada" (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  "documento.entrada" text, id_sucursal integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS "doc_documento.ordencompra" (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  "documento.ordencompra" text, id_sucursal integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS "doc_documento.requisicion" (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  "documento.requisicion" text, id_sucursal integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS "doc_documento.salida" (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  "documento.salida" text, id_sucursal integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS "doc_documento.ot" (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  "documento.ot" text, id_sucursal integer DEFAULT 0, id_equipo integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS doc_incoterm (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  incoterm text);
CREATE TABLE IF NOT EXISTS cat_catalogo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  catalogo text, catalogo_codigo text, codigoinventario text);
CREATE TABLE IF NOT EXISTS doc_itemdocumento (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  itemdocumento text, detalle text, id_documento integer DEFAULT 0, id_catalogo integer DEFAULT 0,
  id_incoterm integer DEFAULT 0, id_itemdocumento_superior integer DEFAULT 0, id_itemdocumento_padre integer DEFAULT 0,
  esurgente integer DEFAULT 0,
  cantidadplaneado numeric DEFAULT 0, cantidadejecutado numeric DEFAULT 0, totalplaneado numeric DEFAULT 0, totalejecutado numeric DEFAULT 0, costoplaneado numeric DEFAULT 0, costoejecutado numeric DEFAULT 0, ivaplaneado numeric DEFAULT 0, ivaejecutado numeric DEFAULT 0, dtoplaneado numeric DEFAULT 0, dtoejecutado numeric DEFAULT 0, valorunitarioplaneado numeric DEFAULT 0, subtotalplaneado numeric DEFAULT 0, subtotalejecutado numeric DEFAULT 0, cantauxiliar numeric DEFAULT 0);
CREATE TABLE IF NOT EXISTS doc_pendientedocumento (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_documento integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS doc_pendientedocumento_doc_itemdocumento (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_pendientedocumento integer DEFAULT 0, id_itemdocumento integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS ort_reportetecnico (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  fecha_fh timestamp);
CREATE TABLE IF NOT EXISTS ort_programacion (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_reportetecnico integer DEFAULT 0, id_tipoprogramacion integer DEFAULT 0, fechacreacion timestamp DEFAULT now(),
  "id_documento.ot" integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS equ_equipo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  equipo text, "id_catalogo.equipo" integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS "cat_catalogo.equipo" (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_familia integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS equ_tipofalla (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  tipofalla text);
CREATE TABLE IF NOT EXISTS equ_falla (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  falla text, falla_codigo text, procedimiento text, id_tipofalla integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS equ_familia_falla (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_familia integer DEFAULT 0, id_falla integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS dis_evento (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_falla integer DEFAULT 0, fecha_fh timestamp DEFAULT now());
CREATE TABLE IF NOT EXISTS equ_trazabilidad (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_reportetecnico integer DEFAULT 0, id_documento integer DEFAULT 0, id_equipo integer DEFAULT 0,
  id_evento integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS cat_pruebachecklist (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  pruebachecklist text);
CREATE TABLE IF NOT EXISTS "cat_catalogo.equipo_pruebachecklist" (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  "id_catalogo.equipo" integer DEFAULT 0, id_pruebachecklist integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS "doc_documento.ot_pruebachecklist" (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  "id_documento.ot" integer DEFAULT 0, id_pruebachecklist integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS cat_atributo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  atributo text, id_tipoatributo integer DEFAULT 0, id_seccionatributo integer);
CREATE TABLE IF NOT EXISTS cat_pruebachecklist_atributo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_pruebachecklist integer DEFAULT 0, id_atributo integer DEFAULT 0, orden integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS equ_opcionatributo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  opcionatributo text, id_atributo integer DEFAULT 0, orden integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS equ_equipoatributo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  equipoatributo text, fecha_ff timestamp, id_atributo integer DEFAULT 0, id_equipo integer DEFAULT 0,
  id_opcionatributo integer DEFAULT 0, "id_documento.ot" integer DEFAULT 0, id_pruebachecklist integer DEFAULT 0,
  id_reportetecnico integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS rep_reporte (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  reporte text, reporte_codigo text);
CREATE TABLE IF NOT EXISTS rep_opcionreporte (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  opcionreporte text, opcionreporte_codigo text, defecto integer DEFAULT 0, id_reporte integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS rep_indicador (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  indicador text, indicador_codigo text, titulo text, descripcion text, cabecera text, id_reporte integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS gui_funcionalidad (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  funcionalidad text, nombrecontrol text);
CREATE TABLE IF NOT EXISTS seg_perfil_funcionalidad (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_perfil integer DEFAULT 0, id_funcionalidad integer DEFAULT 0);
CREATE TABLE IF NOT EXISTS cat_tipocatalogo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  tipocatalogo text);
CREATE TABLE IF NOT EXISTS gen_config (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  config text, modulo text, valor text, descripcion text);
CREATE TABLE IF NOT EXISTS gen_remitentecorreo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  remitentecorreo text, servidor text, puerto text, credenciales text, certificado integer DEFAULT 0,
  esgsuite integer DEFAULT 0, cuentacertificado text, archivocertificado text);
CREATE TABLE IF NOT EXISTS gen_enviocorreo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_remitentecorreo integer DEFAULT 0);

-- Views v_<table>: the row plus the joined columns the callers read, named <table>_<column>.
CREATE OR REPLACE VIEW v_doc_documento AS SELECT d.*, s.id_tipodocumento AS doc_subtipodocumento_id_tipodocumento
  FROM doc_documento d LEFT JOIN doc_subtipodocumento s ON s.id = d.id_subtipodocumento;
-- "doc_documento.<t>" rows share the id of their doc_documento row.
CREATE OR REPLACE VIEW "v_doc_documento.solicitud" AS SELECT x.*, s.prefijo AS doc_documento_solicitud_doc_subtipodocumento_prefijo,
  d.documento_numero AS doc_documento_solicitud_documento_numero, d.fecha_fh AS doc_documento_solicitud_fecha_fh, d.id_subtipodocumento AS doc_documento_solicitud_id_subtipodocumento,
  s.id_tipodocumento AS doc_documento_solicitud_doc_subtipodocumento_id_tipodocumento
  FROM "doc_documento.solicitud" x LEFT JOIN doc_documento d ON d.id = x.id LEFT JOIN doc_subtipodocumento s ON s.id = d.id_subtipodocumento;
CREATE OR REPLACE VIEW "v_doc_documento.cotizacion" AS SELECT x.*, s.prefijo AS doc_documento_cotizacion_doc_subtipodocumento_prefijo,
  d.documento_numero AS doc_documento_cotizacion_documento_numero, d.fecha_fh AS doc_documento_cotizacion_fecha_fh, d.id_subtipodocumento AS doc_documento_cotizacion_id_subtipodocumento,
  s.id_tipodocumento AS doc_documento_cotizacion_doc_subtipodocumento_id_tipodocumento
  FROM "doc_documento.cotizacion" x LEFT JOIN doc_documento d ON d.id = x.id LEFT JOIN doc_subtipodocumento s ON s.id = d.id_subtipodocumento;
CREATE OR REPLACE VIEW "v_doc_documento.entrada" AS SELECT x.*, s.prefijo AS doc_documento_entrada_doc_subtipodocumento_prefijo,
  d.documento_numero AS doc_documento_entrada_documento_numero, d.fecha_fh AS doc_documento_entrada_fecha_fh, d.id_subtipodocumento AS doc_documento_entrada_id_subtipodocumento,
  s.id_tipodocumento AS doc_documento_entrada_doc_subtipodocumento_id_tipodocumento
  FROM "doc_documento.entrada" x LEFT JOIN doc_documento d ON d.id = x.id LEFT JOIN doc_subtipodocumento s ON s.id = d.id_subtipodocumento;
CREATE OR REPLACE VIEW "v_doc_documento.ordencompra" AS SELECT x.*, s.prefijo AS doc_documento_ordencompra_doc_subtipodocumento_prefijo,
  d.documento_numero AS doc_documento_ordencompra_documento_numero, d.fecha_fh AS doc_documento_ordencompra_fecha_fh, d.id_subtipodocumento AS doc_documento_ordencompra_id_subtipodocumento,
  s.id_tipodocumento AS doc_documento_ordencompra_doc_subtipodocumento_id_tipodocumento
  FROM "doc_documento.ordencompra" x LEFT JOIN doc_documento d ON d.id = x.id LEFT JOIN doc_subtipodocumento s ON s.id = d.id_subtipodocumento;
CREATE OR REPLACE VIEW "v_doc_documento.requisicion" AS SELECT x.*, s.prefijo AS doc_documento_requisicion_doc_subtipodocumento_prefijo,
  d.documento_numero AS doc_documento_requisicion_documento_numero, d.fecha_fh AS doc_documento_requisicion_fecha_fh, d.id_subtipodocumento AS doc_documento_requisicion_id_subtipodocumento,
  s.id_tipodocumento AS doc_documento_requisicion_doc_subtipodocumento_id_tipodocumento
  FROM "doc_documento.requisicion" x LEFT JOIN doc_documento d ON d.id = x.id LEFT JOIN doc_subtipodocumento s ON s.id = d.id_subtipodocumento;
CREATE OR REPLACE VIEW "v_doc_documento.salida" AS SELECT x.*, s.prefijo AS doc_documento_salida_doc_subtipodocumento_prefijo,
  d.documento_numero AS doc_documento_salida_documento_numero, d.fecha_fh AS doc_documento_salida_fecha_fh, d.id_subtipodocumento AS doc_documento_salida_id_subtipodocumento,
  s.id_tipodocumento AS doc_documento_salida_doc_subtipodocumento_id_tipodocumento
  FROM "doc_documento.salida" x LEFT JOIN doc_documento d ON d.id = x.id LEFT JOIN doc_subtipodocumento s ON s.id = d.id_subtipodocumento;
CREATE OR REPLACE VIEW "v_doc_documento.ot" AS SELECT x.*, s.prefijo AS doc_documento_ot_doc_subtipodocumento_prefijo,
  d.documento_numero AS doc_documento_ot_documento_numero, d.fecha_fh AS doc_documento_ot_fecha_fh, d.id_subtipodocumento AS doc_documento_ot_id_subtipodocumento,
  s.id_tipodocumento AS doc_documento_ot_doc_subtipodocumento_id_tipodocumento
  FROM "doc_documento.ot" x LEFT JOIN doc_documento d ON d.id = x.id LEFT JOIN doc_subtipodocumento s ON s.id = d.id_subtipodocumento;
CREATE OR REPLACE VIEW v_doc_itemdocumento AS SELECT i.*, t.incoterm AS doc_incoterm_incoterm,
  c.catalogo_codigo AS cat_catalogo_catalogo_codigo, c.codigoinventario AS cat_catalogo_codigoinventario,
  coalesce(p.id_documento, 0) AS doc_itemdocumento_padre_id_documento
  FROM doc_itemdocumento i LEFT JOIN doc_incoterm t ON t.id = i.id_incoterm LEFT JOIN cat_catalogo c ON c.id = i.id_catalogo
  LEFT JOIN doc_itemdocumento p ON p.id = i.id_itemdocumento_padre;
CREATE OR REPLACE VIEW v_doc_pendientedocumento_doc_itemdocumento AS SELECT x.*, p.id_documento AS doc_pendientedocumento_id_documento
  FROM doc_pendientedocumento_doc_itemdocumento x LEFT JOIN doc_pendientedocumento p ON p.id = x.id_pendientedocumento;
CREATE OR REPLACE VIEW v_equ_falla AS SELECT f.*, coalesce(t.tipofalla, '') AS equ_tipofalla_tipofalla
  FROM equ_falla f LEFT JOIN equ_tipofalla t ON t.id = f.id_tipofalla;
CREATE OR REPLACE VIEW v_equ_familia_falla AS SELECT x.*, f.falla AS equ_falla_falla, f.falla_codigo AS equ_falla_falla_codigo,
  f.procedimiento AS equ_falla_procedimiento FROM equ_familia_falla x LEFT JOIN equ_falla f ON f.id = x.id_falla;
CREATE OR REPLACE VIEW v_equ_trazabilidad AS SELECT x.*, coalesce(e.id_falla, 0) AS dis_evento_id_falla
  FROM equ_trazabilidad x LEFT JOIN dis_evento e ON e.id = x.id_evento;
CREATE OR REPLACE VIEW "v_cat_catalogo.equipo_pruebachecklist" AS SELECT x.*, p.pruebachecklist AS cat_pruebachecklist_pruebachecklist
  FROM "cat_catalogo.equipo_pruebachecklist" x LEFT JOIN cat_pruebachecklist p ON p.id = x.id_pruebachecklist;
CREATE OR REPLACE VIEW "v_doc_documento.ot_pruebachecklist" AS SELECT x.*, p.pruebachecklist AS cat_pruebachecklist_pruebachecklist
  FROM "doc_documento.ot_pruebachecklist" x LEFT JOIN cat_pruebachecklist p ON p.id = x.id_pruebachecklist;
CREATE OR REPLACE VIEW v_equ_equipoatributo AS SELECT x.*, a.atributo AS cat_atributo_atributo,
  a.id_tipoatributo AS cat_atributo_id_tipoatributo, a.id_seccionatributo AS cat_atributo_id_seccionatributo
  FROM equ_equipoatributo x LEFT JOIN cat_atributo a ON a.id = x.id_atributo;

-- Reference rows: the document types 1..7 (buscarDocumentos names them by id; codes name the pages
-- forms/doc/<code>.aspx), their states (codes CER and CAN are looked up), the work-order print
-- report and the delete-checklist function. Company 1.
INSERT INTO doc_tipodocumento (id, tipodocumento, tipodocumento_codigo) VALUES (1, 'Solicitud', 'solicitud'),
  (2, 'Orden de trabajo', 'ot'), (3, 'Requisición', 'requisicion'), (4, 'Cotización', 'cotizacion'), (5, 'Entrada', 'entrada'),
  (6, 'Salida', 'salida'), (7, 'Orden de compra', 'ordenCompra') ON CONFLICT DO NOTHING;
SELECT setval('doc_tipodocumento_id_seq', 7);
INSERT INTO doc_estadotipodocumento (eid, id_tipodocumento, estadotipodocumento, estadotipodocumento_codigo)
  SELECT 1, t.id, e.n, e.c FROM doc_tipodocumento t, (VALUES ('Abierto', 'ABI'), ('Cerrado', 'CER'), ('Cancelado', 'CAN')) e(n, c)
  WHERE NOT EXISTS (SELECT 1 FROM doc_estadotipodocumento);
INSERT INTO rep_reporte (eid, reporte, reporte_codigo) SELECT 1, 'Orden de trabajo', 'formatos/pri_OT'
  WHERE NOT EXISTS (SELECT 1 FROM rep_reporte WHERE reporte_codigo = 'formatos/pri_OT');
INSERT INTO gui_funcionalidad (funcionalidad, nombrecontrol) SELECT 'Eliminar lista de chequeo', 'eliminarCheckList'
  WHERE NOT EXISTS (SELECT 1 FROM gui_funcionalidad WHERE nombrecontrol = 'eliminarCheckList');
