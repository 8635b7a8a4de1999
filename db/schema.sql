-- Forms, their fields and the fields' option values, with the stored procedures that the pages
-- call (MariaDB). Each procedure takes exactly the parameters that its caller sends. Loaded at
-- every start: tables are kept, procedures are made anew.
CREATE TABLE IF NOT EXISTS forms (
  ID_form INT AUTO_INCREMENT PRIMARY KEY,
  nazwa VARCHAR(300) NOT NULL,
  date_start DATE NULL,
  date_stop DATE NULL
);

CREATE TABLE IF NOT EXISTS form_fields (
  ID_field INT AUTO_INCREMENT PRIMARY KEY,
  ID_form INT NOT NULL REFERENCES forms (ID_form),
  f_type VARCHAR(50) NOT NULL,
  f_name VARCHAR(50) NOT NULL,
  f_label VARCHAR(4000) NOT NULL,
  value_type VARCHAR(50) NOT NULL,
  c_width INT NOT NULL,
  c_height INT NOT NULL,
  c_minwidth INT NOT NULL,
  c_maxwidth INT NOT NULL,
  c_regexp VARCHAR(50) NOT NULL,
  validate BOOLEAN NOT NULL,
  required BOOLEAN NOT NULL,
  pos INT NOT NULL
);

CREATE TABLE IF NOT EXISTS form_values (
  ID_value INT AUTO_INCREMENT PRIMARY KEY,
  ID_field INT NOT NULL REFERENCES form_fields (ID_field),
  f_label VARCHAR(1000) NOT NULL,
  f_sel BOOLEAN NOT NULL,
  pos INT NOT NULL
);

DELIMITER //

-- nazwa is a LIKE pattern; NULL lists every form.
DROP PROCEDURE IF EXISTS ws_form_search //
CREATE PROCEDURE ws_form_search (IN nazwa VARCHAR(300))
BEGIN
  SELECT f.ID_form, f.nazwa, f.date_start, f.date_stop FROM forms f
  WHERE nazwa IS NULL OR f.nazwa LIKE nazwa ORDER BY f.nazwa, f.ID_form;
END //

DROP PROCEDURE IF EXISTS ws_form_quick //
CREATE PROCEDURE ws_form_quick (IN ID_form INT)
BEGIN
  SELECT f.nazwa, f.date_start, f.date_stop FROM forms f WHERE f.ID_form = ID_form;
END //

-- RETURN_VALUE: the new form's id.
DROP PROCEDURE IF EXISTS ws_form_add //
CREATE PROCEDURE ws_form_add (IN nazwa VARCHAR(300), IN date_start DATE, IN date_stop DATE, OUT RETURN_VALUE INT)
BEGIN
  INSERT INTO forms (nazwa, date_start, date_stop) VALUES (nazwa, date_start, date_stop);
  SET RETURN_VALUE = LAST_INSERT_ID();
END //

-- RETURN_VALUE: the form's id, 0 where there is no such form.
DROP PROCEDURE IF EXISTS ws_form_mod //
CREATE PROCEDURE ws_form_mod (IN ID_form INT, IN nazwa VARCHAR(300), IN date_start DATE, IN date_stop DATE, OUT RETURN_VALUE INT)
BEGIN
  UPDATE forms f SET f.nazwa = nazwa, f.date_start = date_start, f.date_stop = date_stop WHERE f.ID_form = ID_form;
  SET RETURN_VALUE = IF(EXISTS (SELECT 1 FROM forms f WHERE f.ID_form = ID_form), ID_form, 0);
END //

-- The form's fields in their order, then their option values in their order.
DROP PROCEDURE IF EXISTS ws_form_field_values //
CREATE PROCEDURE ws_form_field_values (IN ID_form INT)
BEGIN
  SELECT f.* FROM form_fields f WHERE f.ID_form = ID_form ORDER BY f.pos, f.ID_field;
  SELECT v.ID_value, v.ID_field, v.f_label, v.f_sel, v.pos, f.f_type FROM form_values v
  JOIN form_fields f ON f.ID_field = v.ID_field WHERE f.ID_form = ID_form ORDER BY v.pos, v.ID_value;
END //

DROP PROCEDURE IF EXISTS ws_form_field_details //
CREATE PROCEDURE ws_form_field_details (IN ID_field INT)
BEGIN
  SELECT f.* FROM form_fields f WHERE f.ID_field = ID_field;
END //

-- A pos of -1 puts the new field last.
DROP PROCEDURE IF EXISTS ws_form_field_add //
CREATE PROCEDURE ws_form_field_add (IN ID_form INT, IN f_type VARCHAR(50), IN f_name VARCHAR(50),
  IN f_label VARCHAR(4000), IN value_type VARCHAR(50), IN c_width INT, IN c_height INT, IN c_minwidth INT,
  IN c_maxwidth INT, IN c_regexp VARCHAR(50), IN validate BOOLEAN, IN required BOOLEAN, IN pos INT)
BEGIN
  IF pos < 0 THEN
    SELECT COALESCE(MAX(f.pos), 0) + 1 INTO pos FROM form_fields f WHERE f.ID_form = ID_form;
  END IF;
  INSERT INTO form_fields (ID_form, f_type, f_name, f_label, value_type, c_width, c_height, c_minwidth,
    c_maxwidth, c_regexp, validate, required, pos)
  VALUES (ID_form, f_type, f_name, f_label, value_type, c_width, c_height, c_minwidth,
    c_maxwidth, c_regexp, validate, required, pos);
END //

-- A pos of -1 leaves the field where it stands.
DROP PROCEDURE IF EXISTS ws_form_field_mod //
CREATE PROCEDURE ws_form_field_mod (IN ID_field INT, IN ID_form INT, IN f_type VARCHAR(50), IN f_name VARCHAR(50),
  IN f_label VARCHAR(4000), IN value_type VARCHAR(50), IN c_width INT, IN c_height INT, IN c_minwidth INT,
  IN c_maxwidth INT, IN c_regexp VARCHAR(50), IN validate BOOLEAN, IN required BOOLEAN, IN pos INT)
BEGIN
  UPDATE form_fields f SET f.f_type = f_type, f.f_name = f_name, f.f_label = f_label, f.value_type = value_type,
    f.c_width = c_width, f.c_height = c_height, f.c_minwidth = c_minwidth, f.c_maxwidth = c_maxwidth,
    f.c_regexp = c_regexp, f.validate = validate, f.required = required, f.pos = IF(pos < 0, f.pos, pos)
  WHERE f.ID_field = ID_field AND f.ID_form = ID_form;
END //

-- The field goes with its option values.
DROP PROCEDURE IF EXISTS ws_form_field_del //
CREATE PROCEDURE ws_form_field_del (IN ID_field INT, IN ID_form INT)
BEGIN
  DELETE v FROM form_values v JOIN form_fields f ON f.ID_field = v.ID_field
  WHERE f.ID_field = ID_field AND f.ID_form = ID_form;
  DELETE f FROM form_fields f WHERE f.ID_field = ID_field AND f.ID_form = ID_form;
END //

-- The form's name, the field's type and nxt, the position after the field's last value; no row
-- where the field is not the form's.
DROP PROCEDURE IF EXISTS ws_form_field_quick //
CREATE PROCEDURE ws_form_field_quick (IN ID_form INT, IN ID_field INT)
BEGIN
  SELECT fo.nazwa, f.f_type, (SELECT COUNT(*) + 1 FROM form_values v WHERE v.ID_field = f.ID_field) AS nxt
  FROM forms fo JOIN form_fields f ON f.ID_form = fo.ID_form WHERE fo.ID_form = ID_form AND f.ID_field = ID_field;
END //

DROP PROCEDURE IF EXISTS ws_form_field_value_details //
CREATE PROCEDURE ws_form_field_value_details (IN ID_value INT)
BEGIN
  SELECT v.* FROM form_values v WHERE v.ID_value = ID_value;
END //

-- Puts value vid at position pos of its field (the last where pos is not one of 1 to the count),
-- moving the others so that the positions stay 1, 2, 3 …
DROP PROCEDURE IF EXISTS form_value_move //
CREATE PROCEDURE form_value_move (IN vid INT, IN pos INT)
BEGIN
  DECLARE fid, was, n INT;
  SELECT v.ID_field, v.pos INTO fid, was FROM form_values v WHERE v.ID_value = vid;
  SELECT COUNT(*) INTO n FROM form_values v WHERE v.ID_field = fid;
  IF pos < 1 OR pos > n THEN
    SET pos = n;
  END IF;
  UPDATE form_values v SET v.pos = v.pos - 1 WHERE v.ID_field = fid AND v.pos > was;
  UPDATE form_values v SET v.pos = v.pos + 1 WHERE v.ID_field = fid AND v.pos >= pos;
  UPDATE form_values v SET v.pos = pos WHERE v.ID_value = vid;
END //

-- RETURN_VALUE: the new value's id.
DROP PROCEDURE IF EXISTS ws_form_field_value_add //
CREATE PROCEDURE ws_form_field_value_add (IN ID_field INT, IN f_label VARCHAR(1000), IN f_sel BOOLEAN, IN pos INT,
  INOUT errcode INT, INOUT errmsg VARCHAR(255), OUT RETURN_VALUE INT)
BEGIN
  DECLARE n INT;
  SELECT COUNT(*) INTO n FROM form_values v WHERE v.ID_field = ID_field;
  INSERT INTO form_values (ID_field, f_label, f_sel, pos) VALUES (ID_field, f_label, f_sel, n + 1);
  SET RETURN_VALUE = LAST_INSERT_ID(), errcode = 0, errmsg = '';
  CALL form_value_move(RETURN_VALUE, pos);
END //

-- RETURN_VALUE: the value's id, 0 where the field has no such value.
DROP PROCEDURE IF EXISTS ws_form_field_value_mod //
CREATE PROCEDURE ws_form_field_value_mod (IN ID_value INT, IN ID_field INT, IN f_label VARCHAR(1000), IN f_sel BOOLEAN,
  IN pos INT, INOUT errcode INT, INOUT errmsg VARCHAR(255), OUT RETURN_VALUE INT)
BEGIN
  IF EXISTS (SELECT 1 FROM form_values v WHERE v.ID_value = ID_value AND v.ID_field = ID_field) THEN
    UPDATE form_values v SET v.f_label = f_label, v.f_sel = f_sel WHERE v.ID_value = ID_value;
    CALL form_value_move(ID_value, pos);
    SET errcode = 0, errmsg = '', RETURN_VALUE = ID_value;
  ELSE
    SET errcode = 1, errmsg = 'Nie ma takiej wartości.', RETURN_VALUE = 0;
  END IF;
END //

DROP PROCEDURE IF EXISTS ws_form_field_value_del //
CREATE PROCEDURE ws_form_field_value_del (IN ID_value INT, IN ID_field INT, INOUT errcode INT, INOUT errmsg VARCHAR(255))
BEGIN
  IF EXISTS (SELECT 1 FROM form_values v WHERE v.ID_value = ID_value AND v.ID_field = ID_field) THEN
    -- Moved last first, so that the others keep their positions 1, 2, 3 …
    CALL form_value_move(ID_value, 0);
    DELETE FROM form_values WHERE form_values.ID_value = ID_value;
    SET errcode = 0, errmsg = '';
  ELSE
    SET errcode = 1, errmsg = 'Nie ma takiej wartości.';
  END IF;
END //

DELIMITER ;
