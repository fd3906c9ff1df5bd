-- Sample legacy source catalog for the SQL Server stand-in: a few rows in each table the Convert
-- sections read, including one row of each kind the conversion logs as bad.

CREATE TABLE [DOC_TYPE] ([DOC_TYPE] int, [DOC_NAME] varchar(30), [DESCRIPT] varchar(80));
GO
INSERT INTO [DOC_TYPE] VALUES (1, 'WAR DEED', 'Warranty Deed');
INSERT INTO [DOC_TYPE] VALUES (2, 'MTG', 'Mortgage');
INSERT INTO [DOC_TYPE] VALUES (3, 'REL', 'Release of Mortgage');
-- name over 50 and code over 15 characters: both are truncated and logged
INSERT INTO [DOC_TYPE] VALUES (4, 'AFFIDAVIT OF HEIRSHIP', 'Affidavit of Heirship and Survivorship of the Surviving Joint Tenants');
GO

CREATE TABLE [SUBDIVIS] ([SUBDIVCD] varchar(10), [SUBDIVNA] varchar(60));
GO
INSERT INTO [SUBDIVIS] VALUES ('OAK', 'Oak Hills Addition');
INSERT INTO [SUBDIVIS] VALUES ('RIV', 'Riverside Estates');
GO

CREATE TABLE [CUST] ([CUST_NUMB] varchar(10), [DELIVER_TO] varchar(60), [ADDRESS] varchar(60), [ADDRESS2] varchar(60), [CITY] varchar(60));
GO
INSERT INTO [CUST] VALUES ('C100', 'First Title Company', '100 Main St', 'Suite 2', 'CEDAR RAPIDS IA 52401');
INSERT INTO [CUST] VALUES ('C200', 'Smith Law Office', 'PO Box 7', '', 'WATERLOO IA');
GO

CREATE TABLE [DOC_TRAN] ([DOC_NUMB] int, [DOC_TYPE] int, [REC_DATE] datetime, [REC_TIME] int, [DOC_DATE] datetime,
    [PAGE_CNT] int, [DATE_POST] datetime, [DOC_FEE1] decimal(10,2), [DOC_FEE2] decimal(10,2), [DOC_FEE3] decimal(10,2),
    [DOC_FEE4] decimal(10,2), [DOC_FEE5] decimal(10,2), [CUST_NUMB] varchar(10), [DELIVER_TO] varchar(60),
    [ADDRESS] varchar(60), [ADDRESS2] varchar(60), [CITY] varchar(60), [NOTES] varchar(200), [ASSIGNMENT] varchar(200),
    [DOC_BOOK] varchar(10), [DOC_PAGE] int);
GO
INSERT INTO [DOC_TRAN] VALUES (2020001, 1, '2020-01-15', 930, '2020-01-10', 2, '2020-01-20', 10, 5, 0, 0, 2.5, 'C100', 'First Title Company', '100 Main St', '', 'CEDAR RAPIDS IA 52401', 'Lot split', '', '101', 15);
INSERT INTO [DOC_TRAN] VALUES (2020002, 2, '2020-01-15', 1415, '2020-01-12', 1, '2020-01-21', 0, 0, 0, 0, 0, 'C200', 'Smith Law Office', 'PO Box 7', '', 'WATERLOO IOWA 50701', '', 'Assigned to First Bank', '101', 16);
INSERT INTO [DOC_TRAN] VALUES (2020004, 3, '2020-02-03', 0, '2020-02-01', 1, '2020-02-05', 7, 0, 0, 0, 0, '', '', '', '', 'VIRGINIA CITY', '', '', '', 0);
-- book with a leading zero: logged, not stored
INSERT INTO [DOC_TRAN] VALUES (2020005, 1, '2020-02-04', 1000, '2020-02-01', 1, '2020-02-05', 0, 0, 0, 0, 0, '', '', '', '', '', '', '', '0102', 3);
-- instrument type with no DOC_TYPE row: filed under CONVERSION
INSERT INTO [DOC_TRAN] VALUES (2020006, 9, '2020-02-05', 1100, '2020-02-01', 1, '2020-02-05', 0, 0, 0, 0, 0, '', '', '', '', '', '', '', '', 0);
GO

CREATE TABLE [GRANTOR] ([DOC_NUMB] int, [DOC_TYPE] int, [INDX_LINE] varchar(100));
GO
INSERT INTO [GRANTOR] VALUES (2020001, 1, 'SMITH JOHN');
INSERT INTO [GRANTOR] VALUES (2020001, 1, 'SMITH MARY');
INSERT INTO [GRANTOR] VALUES (2020002, 2, 'JONES ROBERT');
GO

CREATE TABLE [GRANTEE] ([DOC_NUMB] int, [DOC_TYPE] int, [INDX_LINE] varchar(100));
GO
INSERT INTO [GRANTEE] VALUES (2020001, 1, 'BROWN DAVID');
INSERT INTO [GRANTEE] VALUES (2020002, 2, 'FIRST BANK');
GO

CREATE TABLE [SUBBROW] ([DOC_NUMB] int, [SUBDIVCD] varchar(10), [BLOCKNO] varchar(10), [LOTNOLOW] int, [LOTNOHIGH] int, [LOTSUB] varchar(10), [DESCRIPT] varchar(100));
GO
INSERT INTO [SUBBROW] VALUES (2020001, 'OAK', '4', 3, 5, '', 'Oak Hills lots');
-- high lot below low lot: logged, the low lot alone is stored
INSERT INTO [SUBBROW] VALUES (2020002, 'RIV', '1', 7, 2, 'A', '');
GO

CREATE TABLE [TOWNBROW] ([DOC_NUMB] int, [TOWNSHIP] varchar(5), [TOWNSHPDIR] varchar(1), [RANGE] varchar(5), [RANGEDIR] varchar(1),
    [SECTION] varchar(5), [SECTDIV1] varchar(2), [SECTDIV2] varchar(2), [SECTDIV3] varchar(2), [TRACTNO] varchar(10), [DESCRIPT] varchar(100));
GO
INSERT INTO [TOWNBROW] VALUES (2020001, '12', 'N', '5', 'W', '14', 'NW', 'SW', 'NE', 'T1', 'Farm parcel');
INSERT INTO [TOWNBROW] VALUES (2020002, '', 'N', '', '', '', '', '', '', '', '');
GO

CREATE TABLE [LEGAL] ([DOC_NUMB] int, [INDX_LINE] varchar(200));
GO
INSERT INTO [LEGAL] VALUES (2020001, 'EXCEPT THE NORTH 10 FEET');
INSERT INTO [LEGAL] VALUES (2020002, '');
GO

CREATE TABLE [PROPERTY] ([DOC_NUMB] int, [INDX_LINE] varchar(200));
GO
INSERT INTO [PROPERTY] VALUES (2020002, '123 ELM STREET');
GO

CREATE TABLE [ASSIGN] ([DOC_NUMB] int, [INDX_LINE] varchar(100));
GO
INSERT INTO [ASSIGN] VALUES (2020002, 'SEE DOC #2020001');
INSERT INTO [ASSIGN] VALUES (2020004, '1999123 BK 4 PG 7');
GO

CREATE TABLE [ASSIGNF] ([DOC_NUMB] int, [INDX_LINE] varchar(100));
GO
INSERT INTO [ASSIGNF] VALUES (2020004, 'DOC 2020002');
GO
