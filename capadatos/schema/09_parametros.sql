-- forms_gen_maestros reads descripcion of every 'param' row as text, and its own inserts leave it out.
ALTER TABLE gen_config ALTER COLUMN descripcion SET DEFAULT '';
