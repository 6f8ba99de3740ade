-- miscdb\UserList.mdb: the user's own list items, copied to the user folder and to
-- <data>\OtherData. Rows are written by INSERT ... VALUES(...) with no column list (ModFilter.Add_items_to_List),
-- and read in UNION ALL with listitems / listitemssub of dbmain\main<yy><yy>.mdb, so the column
-- order below is the one those statements use. citylist, pinlist, wardlist, date_setting,
-- 234setting and listitemsfrm are made by the program itself (DoDataPathOTP_UserlistMdb).
CREATE TABLE ulistitem ([index] TEXT, fieldname TEXT, input TEXT, category TEXT,
  inputvalidation TEXT, formulaflow TEXT, condition TEXT, single TEXT, status TEXT, subwindow TEXT,
  value TEXT, aliasname TEXT, subinmain TEXT, textname TEXT, From_Year NUMERIC, To_Year NUMERIC,
  VCDone TEXT, BatchNum REAL, Extra1 TEXT, Extra2 TEXT, Extra3 TEXT, Extra4 TEXT, Extra5 TEXT);
CREATE TABLE ulistitemsub (mainfieldname TEXT, [index] TEXT, fieldname TEXT, input TEXT,
  category TEXT, inputvalidation TEXT, formulaflow TEXT, condition TEXT, single TEXT, status TEXT,
  textname TEXT, subwindow TEXT, value TEXT, aliasname TEXT, subinmain TEXT, From_Year NUMERIC,
  To_Year NUMERIC, VCDone TEXT, BatchNum REAL, Extra1 TEXT, Extra2 TEXT, Extra3 TEXT, Extra4 TEXT,
  Extra5 TEXT);
-- The settings of an older install that CheckAndShiftUserMDB (modFunction4.BackupPathAndUserMdb) moves to the
-- settings files when the user data is moved: read "order by rownum", field 0 the setting's
-- number and fields 1 to 3 its values.
CREATE TABLE setting (rownum NUMERIC, value1 TEXT, value2 TEXT, value3 TEXT);
