-- Part of the Oracle stand-in: the Oracle function the program's SQL uses and MariaDB lacks.
-- Loaded with sql_mode=ORACLE by stubs/mariadb.sh.
SET sql_mode=ORACLE;
DELIMITER //
CREATE OR REPLACE FUNCTION TO_NUMBER(str VARCHAR2) RETURN DOUBLE DETERMINISTIC AS
BEGIN
  RETURN CAST(str AS DOUBLE);
END;
//
DELIMITER ;
