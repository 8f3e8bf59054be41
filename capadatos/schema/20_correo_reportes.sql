-- Mail senders and dispatches (gen_inc_remitenteCorreo); report options and indicators (rep_pop_*).
-- A dispatch with no sender holds 0.
CREATE TABLE IF NOT EXISTS gen_remitentecorreo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  remitentecorreo varchar(100), servidor varchar(100), puerto varchar(10), credenciales varchar(100), certificado integer,
  esgsuite integer, cuentacertificado varchar(100), archivocertificado varchar(255));
CREATE TABLE IF NOT EXISTS gen_enviocorreo (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_remitentecorreo integer NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS rep_opcionreporte (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_reporte integer, opcionreporte varchar(100), opcionreporte_codigo varchar(20), defecto integer);
CREATE TABLE IF NOT EXISTS rep_indicador (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  id_reporte integer, indicador varchar(100), indicador_codigo varchar(20), titulo varchar(100), descripcion text, cabecera varchar(100));
