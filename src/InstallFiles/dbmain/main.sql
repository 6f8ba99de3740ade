-- dbmain\main<yy><yy>.mdb, one per assessment year: the tax-form definitions (con). Their rows
-- are the maker's encrypted content and are not shipped: the tables are empty. The build adds
-- the VersionDetails.batchno that check_mdb_version (ModFilter.MdbVersionCheck) expects for the year.
CREATE TABLE VersionDetails (batchno TEXT, versionKey TEXT);

CREATE TABLE mainwindow (fieldname TEXT, [index] TEXT, display TEXT, fieldtype TEXT, input TEXT,
  output TEXT, formula TEXT, category TEXT, inputvalidation TEXT, outputvalidation TEXT,
  subwindow TEXT, foldflag TEXT, condition TEXT, value TEXT, formulaflow TEXT, rowhide TEXT,
  showoutput TEXT, messages TEXT, reportcolumnorder TEXT, underline TEXT, space TEXT,
  changedtext TEXT, subinmain TEXT, reportrowhide TEXT, status TEXT, summary TEXT,
  subfieldname TEXT, subtomain TEXT, subwindowformulaflow TEXT);

CREATE TABLE subwindow (fieldname TEXT, [index] TEXT, display TEXT, fieldtype TEXT, input TEXT,
  output TEXT, formula TEXT, category TEXT, inputvalidation TEXT, condition TEXT, value TEXT,
  formulaflow TEXT, rowhide TEXT, showoutput TEXT, messages TEXT, reportcolumnorder TEXT,
  underline TEXT, space TEXT, changedtext TEXT, reportrowhide TEXT, status TEXT, Month TEXT,
  subfieldname TEXT, subtomain TEXT, subwindowformulaflow TEXT, defaultmap TEXT, grp TEXT,
  mapdescrip TEXT, restrictions TEXT, treeindex TEXT, treeview TEXT);

-- Read in UNION ALL with ulistitem / ulistitemsub of UserList.mdb (modFunction.NextSourceAndListRecords, ModYrch.gotochildwindowwhileopen
-- ...): same columns in the same order.
CREATE TABLE listitems ([index] TEXT, fieldname TEXT, input TEXT, category TEXT,
  inputvalidation TEXT, formulaflow TEXT, condition TEXT, single TEXT, status TEXT, subwindow TEXT,
  value TEXT, aliasname TEXT, subinmain TEXT, textname TEXT, From_Year NUMERIC, To_Year NUMERIC,
  VCDone TEXT, BatchNum REAL, Extra1 TEXT, Extra2 TEXT, Extra3 TEXT, Extra4 TEXT, Extra5 TEXT);
CREATE TABLE listitemssub (mainfieldname TEXT, [index] TEXT, fieldname TEXT, input TEXT,
  category TEXT, inputvalidation TEXT, formulaflow TEXT, condition TEXT, single TEXT, status TEXT,
  textname TEXT, subwindow TEXT, value TEXT, aliasname TEXT, subinmain TEXT, From_Year NUMERIC,
  To_Year NUMERIC, VCDone TEXT, BatchNum REAL, Extra1 TEXT, Extra2 TEXT, Extra3 TEXT, Extra4 TEXT,
  Extra5 TEXT);
