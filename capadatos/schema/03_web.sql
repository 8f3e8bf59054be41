-- The web application's own table: each user's preferences (web.f_str_leerPreferencia / s_guardarPreferencia).
CREATE TABLE IF NOT EXISTS gen_preferencia (id serial PRIMARY KEY, active integer DEFAULT 1, eid integer, licencia text, id_usuario integer,
  preferencia text, valor text);
