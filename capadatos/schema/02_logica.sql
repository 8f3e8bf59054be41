SET client_min_messages = warning;
-- What samm_logica's rules add to 01_datos.sql (checklist sections, permissions per action and
-- document type, moves between document states, tables kept per company, campaigns).

-- A checklist attribute (cat_atributo) may belong to a section; the list shows the section's name
-- before its first attribute.
CREATE TABLE IF NOT EXISTS cat_seccionatributo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  seccionatributo text);

-- Permissions: a role (seg_perfil_funcionalidad.id_perfil) is granted functionalities, each a
-- control and an action (item columns: control doc_itemDocumento, per document type).
ALTER TABLE gui_funcionalidad ADD COLUMN IF NOT EXISTS accion text, ADD COLUMN IF NOT EXISTS id_tipodocumento integer;
INSERT INTO gui_funcionalidad (funcionalidad, nombrecontrol, accion)
  VALUES ('Eliminar listas de chequeo de la OT', 'inc_checkListOT', 'eliminar'), ('Imprimir la OT', 'doc_documento_ot', 'imprimir');
INSERT INTO gui_funcionalidad (funcionalidad, nombrecontrol, accion, id_tipodocumento)
  SELECT 'Ítems: ' || a, 'doc_itemDocumento', a, t FROM generate_series(1, 7) t, unnest(ARRAY['verValores', 'verCosto']) a;
-- Role 1 (administrator) holds every functionality.
INSERT INTO seg_perfil_funcionalidad (eid, id_perfil, id_funcionalidad) SELECT 1, 1, id FROM gui_funcionalidad;

-- Moves between document states (doc_estadotipodocumento_subtipodocumento; subtype or role 0:
-- any): an open document may be closed or cancelled.
INSERT INTO doc_estadotipodocumento_subtipodocumento (eid, id_estadotipodocumento, id_estadotipodocumento_siguiente)
  SELECT a.eid, a.id, b.id FROM doc_estadotipodocumento a JOIN doc_estadotipodocumento b ON b.id_tipodocumento = a.id_tipodocumento AND b.eid = a.eid
  WHERE a.estadotipodocumento_codigo = 'ABI' AND b.estadotipodocumento_codigo IN ('CER', 'CAN');

-- Tables whose rows are kept per company (multiempresa 1).
CREATE TABLE IF NOT EXISTS gen_tabla (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  tabla text, multiempresa integer DEFAULT 0);
INSERT INTO gen_tabla (tabla, multiempresa) VALUES ('equ_campana', 1);

-- Campaigns: the equipment each one covers, pending until attended.
CREATE TABLE IF NOT EXISTS equ_campana (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  campana text);
CREATE TABLE IF NOT EXISTS equ_campana_equipo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_campana integer DEFAULT 0, id_equipo integer DEFAULT 0, atendido integer DEFAULT 0);
