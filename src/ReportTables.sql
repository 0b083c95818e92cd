-- The report tables that the viewer reads: each report's view settings (BOM50703), its parameters
-- (BOM50705), and their ranges for each report option (BOM50706).
CREATE TABLE BOM50703 (RPRTNAME varchar(80) NOT NULL, Category varchar(80) NOT NULL, ViewMode smallint NOT NULL, viewtype smallint NOT NULL, showgroupby smallint NOT NULL);
CREATE TABLE BOM50705 (RPRTNAME varchar(80) NOT NULL, ParameterName varchar(80) NOT NULL, DataType varchar(20) NOT NULL);
CREATE TABLE BOM50706 (HMS_Report_Option varchar(20) NOT NULL, RPRTNAME varchar(80) NOT NULL, ParameterName varchar(80) NOT NULL, From_Param varchar(100) NOT NULL, To_Param varchar(100) NOT NULL);
