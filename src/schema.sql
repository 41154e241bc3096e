-- The metadata database: one table per business object, with the columns its class declares,
-- and the stored procedures that the business objects call.

CREATE TABLE DatabaseProfileSearch (
    search_PrimaryKey INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    search_Type INT NULL,
    search_Schema VARCHAR(10) NULL,
    search_Database VARCHAR(10) NULL,
    search_Name VARCHAR(10) NULL
);

CREATE TABLE DBEAssemblies (
    as_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    as_db_pk INT NULL,
    as_Rank INT NULL,
    as_securitylevel INT NULL,
    as_assemblypath LONGTEXT NULL,
    as_PostDeployScript LONGTEXT NULL,
    as_createsps BOOLEAN NULL,
    as_spnametype INT NULL,
    as_created DATETIME(6) NULL,
    as_autosprocschema VARCHAR(100) NULL
);

CREATE TABLE DBEDatabases (
    db_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    db_dbe_pk INT NULL,
    db_name VARCHAR(100) NULL,
    db_desc LONGTEXT NULL,
    db_enablebroker BOOLEAN NULL,
    db_timestamp DATETIME(6) NULL,
    db_collation VARCHAR(128) NULL
);

CREATE TABLE DBEDataFiles (
    fil_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    fil_fg_pk INT NULL,
    fil_name VARCHAR(120) NULL,
    fil_growthtype INT NULL,
    fil_growthamt DECIMAL(18, 2) NULL,
    fil_maxfilesize DECIMAL(18, 2) NULL,
    fil_initialfilesize DECIMAL(18, 2) NULL,
    fil_created DATETIME(6) NULL
);

CREATE TABLE DBEDeploymentData (
    dd_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    dd_dbe_pk INT NULL,
    dd_name VARCHAR(50) NULL,
    dd_desc LONGTEXT NULL,
    dd_type INT NULL,
    dd_serverorfilename LONGTEXT NULL,
    dd_windowsauth BOOLEAN NULL,
    dd_username VARCHAR(50) NULL,
    dd_password VARCHAR(50) NULL,
    dd_sourcedatabase VARCHAR(255) NULL,
    dd_database INT NULL,
    dd_table INT NULL,
    dd_selectioncriteria LONGTEXT NULL,
    dd_childlevels INT NULL,
    dd_mergetype INT NULL,
    dd_fld_IfExistsField INT NULL,
    dd_created DATETIME(6) NULL
);

CREATE TABLE DBEFields (
    fld_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    fld_tbl_pk INT NULL,
    fld_name VARCHAR(100) NULL,
    fld_desc LONGTEXT NULL,
    fld_comment LONGTEXT NULL,
    fld_type INT NULL,
    fld_size INT NULL,
    fld_precision INT NULL,
    fld_scale INT NULL,
    fld_identity BOOLEAN NULL,
    fld_identityseed INT NULL,
    fld_identityincrement INT NULL,
    fld_primarykey BOOLEAN NULL,
    fld_allownull BOOLEAN NULL,
    fld_PrimaryKeyUpdatable BOOLEAN NULL,
    fld_IsFileStream BOOLEAN NULL,
    fld_IsFileStreamRowGuid BOOLEAN NULL,
    fld_rank INT NULL,
    fld_defaultvalue LONGTEXT NULL,
    fld_RowGuid BOOLEAN NULL,
    fld_timestamp DATETIME(6) NULL
);

CREATE TABLE DBEFileGroups (
    fg_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    fg_db_pk INT NULL,
    fg_name VARCHAR(120) NULL,
    fg_readonly BOOLEAN NULL,
    fg_IsFileStream BOOLEAN NULL,
    fg_default BOOLEAN NULL,
    fg_created DATETIME(6) NULL
);

CREATE TABLE DBEFunctions (
    udf_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    udf_db_pk INT NULL,
    udf_Priority INT NULL,
    udf_Schema VARCHAR(256) NULL,
    udf_Name VARCHAR(256) NULL,
    udf_Description LONGTEXT NULL,
    udf_PreCreate LONGTEXT NULL,
    udf_Procedure LONGTEXT NULL,
    udf_BindToSchema BOOLEAN NULL,
    udf_CreatedAt DATETIME(6) NULL
);

CREATE TABLE DBEHistory (
    dbh_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    dbh_dbe_pk INT NULL,
    dbh_historytype INT NULL,
    dbh_type INT NULL,
    dbh_typepk INT NULL,
    dbh_typeparentpk INT NULL,
    dbh_oldname VARCHAR(100) NULL,
    dbh_timestamp DATETIME(6) NULL
);

CREATE TABLE DBEIndexes (
    idx_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    idx_tbl_pk INT NULL,
    idx_name VARCHAR(100) NULL,
    idx_desc LONGTEXT NULL,
    idx_type INT NULL,
    idx_unique BOOLEAN NULL,
    idx_uniquetype INT NULL,
    idx_clustered BOOLEAN NULL,
    idx_ignoreduplicatekey BOOLEAN NULL,
    idx_fillfactor INT NULL,
    idx_padindex BOOLEAN NULL,
    idx_timestamp DATETIME(6) NULL
);

CREATE TABLE DBEIndexFields (
    idf_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    idf_idx_pk INT NULL,
    idf_fieldpk INT NULL,
    idf_direction INT NULL,
    idf_timestamp DATETIME(6) NULL
);

CREATE TABLE DBEProcedures (
    sp_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    sp_db_pk INT NULL,
    sp_priority INT NULL,
    sp_Category VARCHAR(512) NULL,
    sp_schema VARCHAR(256) NULL,
    sp_name VARCHAR(255) NULL,
    sp_desc LONGTEXT NULL,
    sp_precreate LONGTEXT NULL,
    sp_procedure LONGTEXT NULL,
    sp_RequireVersion BOOLEAN NULL,
    sp_RequiredMajorVersion INT NULL,
    sp_created DATETIME(6) NULL
);

CREATE TABLE DBEProfile (
    dbe_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    dbe_title VARCHAR(100) NULL,
    dbe_Category VARCHAR(512) NULL,
    dbe_desc LONGTEXT NULL,
    dbe_profileversion INT NULL,
    dbe_databaseversion INT NULL,
    dbe_tableversion INT NULL,
    dbe_packagelocation LONGTEXT NULL,
    dbe_packagename VARCHAR(100) NULL,
    dbe_packagepassword VARCHAR(20) NULL,
    dbe_packagedata INT NULL,
    dbe_PackageCompression INT NULL,
    dbe_omitdeptypes BOOLEAN NULL,
    dbe_allownulldefault BOOLEAN NULL,
    dbe_timestamp DATETIME(6) NULL
);

CREATE TABLE DBERelationships (
    rl_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    rl_tbl_pk INT NULL,
    rl_name VARCHAR(100) NULL,
    rl_desc LONGTEXT NULL,
    rl_PrimaryKeyTable INT NULL,
    rl_PrimaryKeyField INT NULL,
    rl_ForeignKeyTable INT NULL,
    rl_ForeignKeyField INT NULL,
    rl_EnforceInsertsUpdates BOOLEAN NULL,
    rl_CascadeUpdates INT NULL,
    rl_CascadeDeletes INT NULL,
    rl_enforcereplication BOOLEAN NULL,
    rl_checkexistingdata BOOLEAN NULL,
    rl_timestamp DATETIME(6) NULL
);

CREATE TABLE DBEScripts (
    sc_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    sc_dbe_pk INT NULL,
    sc_db_ToExecuteOn INT NULL,
    sc_Type INT NULL,
    sc_Priority INT NULL,
    sc_Description VARCHAR(500) NULL,
    sc_Sql LONGTEXT NULL,
    sc_CreatedAt DATETIME(6) NULL,
    sc_Version INT NULL
);

CREATE TABLE DBETables (
    tbl_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    tbl_db_pk INT NULL,
    tbl_schema VARCHAR(256) NULL,
    tbl_name VARCHAR(100) NULL,
    tbl_desc LONGTEXT NULL,
    tbl_insertsproc BOOLEAN NULL,
    tbl_insertsprocname VARCHAR(150) NULL,
    tbl_updatesproc BOOLEAN NULL,
    tbl_updateconcurrency INT NULL,
    tbl_updatesprocname VARCHAR(150) NULL,
    tbl_deletesproc BOOLEAN NULL,
    tbl_deleteconcurrency INT NULL,
    tbl_deletesprocname VARCHAR(150) NULL,
    tbl_versioncolumn VARCHAR(100) NULL,
    tbl_filegroup INT NULL,
    tbl_AutoPkIndexGeneration BOOLEAN NULL,
    tbl_DefaultPrefix VARCHAR(20) NULL,
    tbl_timestamp DATETIME(6) NULL
);

CREATE TABLE DBETriggers (
    tr_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    tr_tbl_pk INT NULL,
    tr_Name VARCHAR(255) NULL,
    tr_Description LONGTEXT NULL,
    tr_PreCreate LONGTEXT NULL,
    tr_ProcedureCode LONGTEXT NULL,
    tr_CreatedAt DATETIME(6) NULL,
    tr_Version INT NULL
);

CREATE TABLE DBEViewIndexes (
    vidx_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    vidx_vw_pk INT NULL,
    vidx_name VARCHAR(255) NULL,
    vidx_desc LONGTEXT NULL,
    vidx_clustered BOOLEAN NULL,
    vidx_unique BOOLEAN NULL,
    vidx_indextype INT NULL,
    vidx_fillfactor INT NULL,
    vidx_padindex BOOLEAN NULL,
    vidx_timestamp DATETIME(6) NULL
);

CREATE TABLE DBEViewIndexFields (
    idf_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    idf_vidx_pk INT NULL,
    idf_fieldname VARCHAR(255) NULL,
    idf_direction INT NULL,
    idf_timestamp DATETIME(6) NULL
);

CREATE TABLE DBEViews (
    vw_pk INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    vw_db_pk INT NULL,
    vw_priority INT NULL,
    vw_schema VARCHAR(256) NULL,
    vw_name VARCHAR(255) NULL,
    vw_desc LONGTEXT NULL,
    vw_sqltext LONGTEXT NULL,
    vw_bindtoschema BOOLEAN NULL,
    vw_created DATETIME(6) NULL
);

DELIMITER //

-- Saves a new row with row version 1; returns its key and version.
CREATE PROCEDURE DBEScripts_Insert(p_sc_dbe_pk INT, p_sc_db_ToExecuteOn INT, p_sc_Type INT, p_sc_Priority INT, p_sc_Description VARCHAR(500), p_sc_Sql LONGTEXT, p_sc_CreatedAt DATETIME(6))
BEGIN
    INSERT INTO DBEScripts (sc_dbe_pk, sc_db_ToExecuteOn, sc_Type, sc_Priority, sc_Description, sc_Sql, sc_CreatedAt, sc_Version) VALUES (p_sc_dbe_pk, p_sc_db_ToExecuteOn, p_sc_Type, p_sc_Priority, p_sc_Description, p_sc_Sql, p_sc_CreatedAt, 1);
    SELECT sc_pk, sc_Version FROM DBEScripts WHERE sc_pk = LAST_INSERT_ID();
END //

-- Saves the row only if its version is still the one read, and returns the new version;
-- returns no row when another save changed it first.
CREATE PROCEDURE DBEScripts_Update(p_sc_pk INT, p_sc_dbe_pk INT, p_sc_db_ToExecuteOn INT, p_sc_Type INT, p_sc_Priority INT, p_sc_Description VARCHAR(500), p_sc_Sql LONGTEXT, p_sc_CreatedAt DATETIME(6), p_sc_Version INT)
BEGIN
    UPDATE DBEScripts SET sc_dbe_pk = p_sc_dbe_pk, sc_db_ToExecuteOn = p_sc_db_ToExecuteOn, sc_Type = p_sc_Type, sc_Priority = p_sc_Priority, sc_Description = p_sc_Description, sc_Sql = p_sc_Sql, sc_CreatedAt = p_sc_CreatedAt, sc_Version = sc_Version + 1 WHERE sc_pk = p_sc_pk AND sc_Version = p_sc_Version;
    IF ROW_COUNT() > 0 THEN
        SELECT sc_Version FROM DBEScripts WHERE sc_pk = p_sc_pk;
    END IF;
END //

CREATE PROCEDURE DBEScripts_Delete(p_sc_pk INT)
BEGIN
    DELETE FROM DBEScripts WHERE sc_pk = p_sc_pk;
END //

-- Saves a new row with row version 1; returns its key and version.
CREATE PROCEDURE DBETriggers_Insert(p_tr_tbl_pk INT, p_tr_Name VARCHAR(255), p_tr_Description LONGTEXT, p_tr_PreCreate LONGTEXT, p_tr_ProcedureCode LONGTEXT, p_tr_CreatedAt DATETIME(6))
BEGIN
    INSERT INTO DBETriggers (tr_tbl_pk, tr_Name, tr_Description, tr_PreCreate, tr_ProcedureCode, tr_CreatedAt, tr_Version) VALUES (p_tr_tbl_pk, p_tr_Name, p_tr_Description, p_tr_PreCreate, p_tr_ProcedureCode, p_tr_CreatedAt, 1);
    SELECT tr_pk, tr_Version FROM DBETriggers WHERE tr_pk = LAST_INSERT_ID();
END //

-- Saves the row only if its version is still the one read, and returns the new version;
-- returns no row when another save changed it first.
CREATE PROCEDURE DBETriggers_Update(p_tr_pk INT, p_tr_tbl_pk INT, p_tr_Name VARCHAR(255), p_tr_Description LONGTEXT, p_tr_PreCreate LONGTEXT, p_tr_ProcedureCode LONGTEXT, p_tr_CreatedAt DATETIME(6), p_tr_Version INT)
BEGIN
    UPDATE DBETriggers SET tr_tbl_pk = p_tr_tbl_pk, tr_Name = p_tr_Name, tr_Description = p_tr_Description, tr_PreCreate = p_tr_PreCreate, tr_ProcedureCode = p_tr_ProcedureCode, tr_CreatedAt = p_tr_CreatedAt, tr_Version = tr_Version + 1 WHERE tr_pk = p_tr_pk AND tr_Version = p_tr_Version;
    IF ROW_COUNT() > 0 THEN
        SELECT tr_Version FROM DBETriggers WHERE tr_pk = p_tr_pk;
    END IF;
END //

CREATE PROCEDURE DBETriggers_Delete(p_tr_pk INT)
BEGIN
    DELETE FROM DBETriggers WHERE tr_pk = p_tr_pk;
END //

-- Finds the profile's procedures (1), functions (2), views (3) and scripts (4) whose names and
-- descriptions, or whose code, match queryText, a LIKE pattern.
CREATE PROCEDURE Search_Query(profilePk INT, queryText VARCHAR(4000), includeNamesAndDescriptions BOOLEAN, includeCodeBody BOOLEAN,
    includeProcedures BOOLEAN, includeFunctions BOOLEAN, includeViews BOOLEAN, includeDeployScripts BOOLEAN)
BEGIN
    SELECT sp_pk AS search_PrimaryKey, 1 AS search_Type, COALESCE(sp_schema, '') AS search_Schema, db_name AS search_Database, sp_name AS search_Name
      FROM DBEProcedures JOIN DBEDatabases ON sp_db_pk = db_pk
     WHERE includeProcedures AND db_dbe_pk = profilePk
       AND ((includeNamesAndDescriptions AND (sp_name LIKE queryText OR sp_desc LIKE queryText)) OR (includeCodeBody AND sp_procedure LIKE queryText))
    UNION ALL
    SELECT udf_pk, 2, COALESCE(udf_Schema, ''), db_name, udf_Name
      FROM DBEFunctions JOIN DBEDatabases ON udf_db_pk = db_pk
     WHERE includeFunctions AND db_dbe_pk = profilePk
       AND ((includeNamesAndDescriptions AND (udf_Name LIKE queryText OR udf_Description LIKE queryText)) OR (includeCodeBody AND udf_Procedure LIKE queryText))
    UNION ALL
    SELECT vw_pk, 3, COALESCE(vw_schema, ''), db_name, vw_name
      FROM DBEViews JOIN DBEDatabases ON vw_db_pk = db_pk
     WHERE includeViews AND db_dbe_pk = profilePk
       AND ((includeNamesAndDescriptions AND (vw_name LIKE queryText OR vw_desc LIKE queryText)) OR (includeCodeBody AND vw_sqltext LIKE queryText))
    UNION ALL
    SELECT sc_pk, 4, '', COALESCE(db_name, ''), COALESCE(sc_Description, '')
      FROM DBEScripts LEFT JOIN DBEDatabases ON sc_db_ToExecuteOn = db_pk
     WHERE includeDeployScripts AND sc_dbe_pk = profilePk
       AND ((includeNamesAndDescriptions AND sc_Description LIKE queryText) OR (includeCodeBody AND sc_Sql LIKE queryText));
END //

DELIMITER ;
