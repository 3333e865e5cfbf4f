-- The database of the program, in MariaDB's dialect: every table the code names, and every
-- stored procedure it calls, each procedure's parameters named and ordered as its callers add
-- them. Run by the installer (osql) and by scripts/db.sh; the server runs with
-- --lower-case-table-names=1.

-- ==================== Tables ====================


-- ==================== Procedures of MM_User ====================
DELIMITER //


DELIMITER ;

-- ==================== Procedures of MM_Nodes ====================
DELIMITER //


DELIMITER ;

-- ==================== Procedures of MM_Document ====================
DELIMITER //


DELIMITER ;

-- ==================== Procedures of MM_CommonFunctions ====================
DELIMITER //


DELIMITER ;

-- ==================== Procedures of MM_Searches and MM_PseudoTables ====================
DELIMITER //


DELIMITER ;

-- ==================== Procedures of the web pages' classes ====================
DELIMITER //


DELIMITER ;

-- ==================== Procedures of the service ====================
DELIMITER //


DELIMITER ;
