-- Stand-in for the host program's SQL Server database on PostgreSQL: the host's tables with the
-- columns the plug-in's SQL reads, and the T-SQL it uses that PostgreSQL lacks.

CREATE TABLE fmsproject (rkv_key text PRIMARY KEY, name text);
CREATE TABLE t_liegenschaft (liegid text PRIMARY KEY, wirtschaftskoerper text, strasse text, ort text, plz text, eigentuemer text);
CREATE TABLE qrr_raum (rkv_id text PRIMARY KEY, tuersnr text, raumbuchnummer text, nutzung text);
CREATE TABLE qrr_fenster (rkv_id text PRIMARY KEY);
CREATE TABLE t_items_area (rkv_id text, gewerk_id int, attributes text, end_date date);
CREATE TABLE t_doc_category (categoryid int PRIMARY KEY, kurz text, name text, providedname text);
CREATE TABLE t_doc_word (categoryid int, wid int, name text, PRIMARY KEY (categoryid, wid));
CREATE TABLE t_doc_ext (id serial PRIMARY KEY, categoryid int, wid int, rkv_id text, docname text);

-- LEN: length without trailing blanks.
CREATE FUNCTION len(s text) RETURNS int LANGUAGE sql IMMUTABLE AS $$ SELECT length(rtrim(s)) $$;

-- CHARINDEX(find, s [, start]): 1-based position of find in s from start (below 1 counts as 1), 0 if absent.
CREATE FUNCTION charindex(find text, s text, start int) RETURNS int LANGUAGE sql IMMUTABLE AS $$
    SELECT CASE WHEN strpos(substr(s, greatest(start, 1)), find) = 0 THEN 0
                ELSE strpos(substr(s, greatest(start, 1)), find) + greatest(start, 1) - 1 END $$;
CREATE FUNCTION charindex(find text, s text) RETURNS int LANGUAGE sql IMMUTABLE AS $$ SELECT charindex(find, s, 1) $$;

-- text + text concatenates.
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);

-- text = int converts the text to int, as T-SQL does.
CREATE FUNCTION tsql_text_eq_int(a text, b int) RETURNS boolean LANGUAGE sql IMMUTABLE AS $$ SELECT a::int = b $$;
CREATE OPERATOR = (LEFTARG = text, RIGHTARG = int, FUNCTION = tsql_text_eq_int);
