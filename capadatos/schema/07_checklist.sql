-- Checklist values are kept per company: the report's checklist (006) finds its stored values
-- with the session's company, so equ_equipoAtributo rows (saved with the keys "equ_equipoAtributo"
-- and "equ_equipo") carry it.
INSERT INTO gen_tabla (tabla, multiempresa) VALUES ('equ_equipoAtributo', 1), ('equ_equipo', 1);
