-- Stand-in for SQL Server built-ins and host database functions the plug-in's SQL calls,
-- defined in PostgreSQL so that the data source's translation need not touch them.
SET search_path = dbo, public;
CREATE FUNCTION isnull(anycompatible, anycompatible) RETURNS anycompatible
  LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';
-- LEN ignores trailing blanks
CREATE FUNCTION len(text) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT length(rtrim($1))';
-- string concatenation with +, NULL when one side is NULL
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);
CREATE FUNCTION dbo.spsplitstring(list text, separator text) RETURNS TABLE (pnr citext)
  LANGUAGE sql IMMUTABLE AS 'SELECT unnest(string_to_array($1, $2))::citext';
-- value of attribute name in 'NAME=value;NAME=value'
CREATE FUNCTION rkv.getattvalue(attributes text, name text) RETURNS citext LANGUAGE sql IMMUTABLE AS
  'SELECT substr(p, strpos(p, ''='') + 1)::citext FROM unnest(string_to_array($1, '';'')) p
   WHERE lower(split_part(p, ''='', 1)) = lower($2) LIMIT 1';
