SET client_min_messages = warning;
-- Tables of samm_logica's rules (checklists, permissions, document states, campaigns, faults).
-- IF NOT EXISTS: 01_datos.sql may already hold some of them.

-- Checklists: a list's attributes in order; an attribute has a type (1 text 2 number 3 date
-- 4/9/10 option 5 multiple choice 6 long text 7/11 file 8 autonumber) and may belong to a section.
CREATE TABLE IF NOT EXISTS cat_seccionatributo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  seccionatributo text);
CREATE TABLE IF NOT EXISTS cat_atributo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer);
ALTER TABLE cat_atributo ADD COLUMN IF NOT EXISTS atributo text, ADD COLUMN IF NOT EXISTS id_tipoatributo integer,
  ADD COLUMN IF NOT EXISTS id_seccionatributo integer;
CREATE TABLE IF NOT EXISTS cat_pruebachecklist_atributo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_pruebachecklist integer, id_atributo integer, orden integer DEFAULT 0);

-- Permissions: a role (id_perfil) is granted functionalities (a control and an action; item
-- columns per document type).
CREATE TABLE IF NOT EXISTS gui_funcionalidad (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer);
ALTER TABLE gui_funcionalidad ADD COLUMN IF NOT EXISTS funcionalidad text, ADD COLUMN IF NOT EXISTS nombrecontrol text,
  ADD COLUMN IF NOT EXISTS accion text, ADD COLUMN IF NOT EXISTS id_tipodocumento integer;
CREATE TABLE IF NOT EXISTS seg_perfil_funcionalidad (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer);
ALTER TABLE seg_perfil_funcionalidad ADD COLUMN IF NOT EXISTS id_perfil integer, ADD COLUMN IF NOT EXISTS id_funcionalidad integer;
INSERT INTO gui_funcionalidad (funcionalidad, nombrecontrol)
  SELECT 'Eliminar lista de chequeo', 'eliminarCheckList' WHERE NOT EXISTS (SELECT 1 FROM gui_funcionalidad WHERE nombrecontrol = 'eliminarCheckList');
INSERT INTO gui_funcionalidad (funcionalidad, nombrecontrol, accion)
  VALUES ('Eliminar listas de chequeo de la OT', 'inc_checkListOT', 'eliminar'), ('Imprimir la OT', 'doc_documento_ot', 'imprimir');
INSERT INTO gui_funcionalidad (funcionalidad, nombrecontrol, accion, id_tipodocumento)
  SELECT 'Ítems: ' || a, 'doc_itemDocumento', a, t FROM generate_series(1, 7) t, unnest(ARRAY['verValores', 'verCosto']) a;

-- Moves between document states (doc_estadotipodocumento, 01_datos.sql) per subtype; subtype or
-- role 0/null: any. An open document may be closed or cancelled.
CREATE TABLE IF NOT EXISTS doc_estadotipodocumento_subtipodocumento (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer);
ALTER TABLE doc_estadotipodocumento_subtipodocumento ADD COLUMN IF NOT EXISTS id_subtipodocumento integer, ADD COLUMN IF NOT EXISTS id_estadotipodocumento integer,
  ADD COLUMN IF NOT EXISTS id_estadotipodocumento_siguiente integer, ADD COLUMN IF NOT EXISTS id_perfil integer;
INSERT INTO doc_estadotipodocumento_subtipodocumento (eid, id_estadotipodocumento, id_estadotipodocumento_siguiente)
  SELECT a.eid, a.id, b.id FROM doc_estadotipodocumento a JOIN doc_estadotipodocumento b ON b.id_tipodocumento = a.id_tipodocumento AND b.eid = a.eid
  WHERE a.estadotipodocumento_codigo = 'ABI' AND b.estadotipodocumento_codigo IN ('CER', 'CAN');

-- Tables whose rows are kept per company.
CREATE TABLE IF NOT EXISTS gen_tabla (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  tabla text, multiempresa integer DEFAULT 0);

-- Campaigns: the equipment each one covers, pending until attended.
CREATE TABLE IF NOT EXISTS equ_campana (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  campana text);
CREATE TABLE IF NOT EXISTS equ_campana_equipo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_campana integer, id_equipo integer, atendido integer DEFAULT 0);
