-- miscdb\RptTemplate.mdb: report scratch tables, copied to the user folder and filled by the
-- program (modFunction.gridtodatabaseonepage, modFunction2.ReportGridToDatabase, frmSal1.picprint_Click; revised and BankName by modFunction2.AssesseeInfoAndZipExtract).
-- yearChange is made there by SELECT INTO.
CREATE TABLE assesseeinfo (Name TEXT, fname TEXT, address TEXT, gender TEXT, scitizen TEXT,
  aadhaar TEXT, opted_tax_section TEXT, Post TEXT, pincode TEXT, DOB TEXT, Status TEXT,
  Asstyear TEXT, prevyear TEXT, filingreturn TEXT, PAN TEXT, ward TEXT, mobileno TEXT, Emailid TEXT,
  revised TEXT, BankName TEXT);
CREATE TABLE report (RowNo INTEGER, fieldname TEXT, col2 TEXT, col3 TEXT, col4 TEXT, col5 TEXT,
  underline TEXT, condition TEXT, Font TEXT, Space TEXT, fieldtype TEXT, [Index] TEXT, Schedule_No TEXT);
CREATE TABLE reportmorecolumns (RowNo INTEGER, fieldname TEXT, col2 TEXT, col3 TEXT, col4 TEXT,
  col5 TEXT, col6 TEXT, col7 TEXT, col8 TEXT, col9 TEXT, col10 TEXT, col11 TEXT, col12 TEXT,
  col13 TEXT, col14 TEXT, col15 TEXT, col16 TEXT, col17 TEXT, col18 TEXT, col19 TEXT, col20 TEXT,
  col21 TEXT, col22 TEXT, col23 TEXT, col24 TEXT, col25 TEXT, underline TEXT, condition TEXT,
  Font TEXT, Space TEXT, fieldtype TEXT, totalcolumns TEXT);
