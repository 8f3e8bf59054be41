-- Schema of the data layer (PostgreSQL). Given SQL is SQL Server's; the bridge here: lower-case
-- names, dotted names quoted, flags as integer, and "+" joining text.
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);

-- Every table carries: id serial primary key, active integer default 1, eid integer (company),
-- licencia text, id_usuario integer.
CREATE TABLE gen_moneda (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  abreviatura text);
