-- miscdb\others.mdb (conothers). The program's definitions kept here (the MIS formula rows,
-- statuses, form and challan layouts, bill settings) are the maker's content and are not
-- shipped: the tables are empty. Only the batch number that check_mdb_version (ModFilter.MdbVersionCheck)
-- compares is given; with another one the file is copied again at every open.
CREATE TABLE VersionDetails (batchno TEXT, versionKey TEXT);
INSERT INTO VersionDetails (batchno) VALUES ('1450');

-- MIS column definitions: column 0 is AssesseeKey, every other column is one MIS field
-- (CREATE_TABLE_MIS, ModFilter.MisTableCreation). Formula for CA-ERP, FormulaGST for GST (frmSplash).
CREATE TABLE Formula (AssesseeKey TEXT);
CREATE TABLE FormulaGST (AssesseeKey TEXT);

CREATE TABLE status_chr (Actual_Status TEXT, Actual_Status_Chr TEXT, Display_Status TEXT,
  Listitem_Status_Chr TEXT, FromYear NUMERIC, ordercol NUMERIC, pan4thChr TEXT);
-- Each row describes one bill column; fields after colName fill the settings rows of frmBill.
CREATE TABLE Bill_formula (colName TEXT, [Index] TEXT, ColNo NUMERIC, formula TEXT);
CREATE TABLE BSRCode (BsrCode TEXT, BankName TEXT, BranchName TEXT);
CREATE TABLE colors ([default] TEXT, cellbackcolor TEXT);
CREATE TABLE tips (tipID NUMERIC, tiptext TEXT);
CREATE TABLE LstItemVC (UserdataTableName TEXT, Category TEXT, windowname TEXT, [index] TEXT,
  col TEXT, action TEXT, From_Year NUMERIC, To_Year NUMERIC);
-- Date and 234 settings offered by frmdatesettings.
CREATE TABLE upd_set (Description TEXT, Status TEXT, default_values TEXT, Asstyear TEXT,
  inputvalidation TEXT, windowname TEXT, in_dex TEXT, colnum TEXT, Ordercol NUMERIC);
CREATE TABLE [234_upd_set] (Description TEXT, Status TEXT, default_values TEXT, Asstyear TEXT,
  inputvalidation TEXT, windowname TEXT, in_dex TEXT, colnum TEXT, Ordercol NUMERIC);

-- Challan layouts (dataforchallan, modFunction.dataforchallan).
CREATE TABLE FbtChallan (r NUMERIC, slno NUMERIC, label2d TEXT, formula2d TEXT,
  replaceforzero TEXT, textname TEXT, textnameformula TEXT, sortcol TEXT, ControlName TEXT,
  ControlType TEXT, ControlValue TEXT);
CREATE TABLE WtaxChallan (r NUMERIC, slno NUMERIC, label2d TEXT, formula2d TEXT,
  replaceforzero TEXT, textname TEXT, textnameformula TEXT, sortcol TEXT, ControlName TEXT,
  ControlType TEXT, ControlValue TEXT);
CREATE TABLE SelfChallan (r NUMERIC, slno NUMERIC, label2d TEXT, formula2d TEXT,
  replaceforzero TEXT, textname TEXT, textnameformula TEXT, sortcol TEXT, ControlName TEXT,
  ControlType TEXT, ControlValue TEXT);

-- Form layouts read by dataforforms_30 (modFunction2.PdfPagesAndFormsData) under the names the code gives.
CREATE TABLE FormBill (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT,
  coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE Comp_head (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT,
  coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE Form30 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT,
  coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE Form10B_1516 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT,
  coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_10B TEXT);
CREATE TABLE Form29B_1516 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT,
  coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_29B TEXT);
CREATE TABLE Form3CEB_1516 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT,
  coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_F3CEB TEXT);
-- Form 16 (frmform16.RecordButtonsAndFormEvents) and its part B, one layout for a range of years (frmform16.QuarterAndPartBBoxes
-- cmdform16partb_Click); Form 29C and 10BB of 2015-2016 (modFunction4.OtherFormsAndItrSwitch, frmmain.OtherFormEReturns); the
-- TDS export of each assessment year, WinTDS_<yy><yy> (frmmain.XmlExportAndTrackChanges).
CREATE TABLE Form16 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE Form16AA (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE Form16_partB_1819 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE Form16_partB_1920 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE Form16_partB_2122 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE Form16_partB_2324 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE Form16_partB_2425 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE Form29C_1516 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_29C TEXT);
CREATE TABLE FORM10BB_1516 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_10BB TEXT);
CREATE TABLE WinTDS_1516 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE WinTDS_1617 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE WinTDS_1718 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE WinTDS_1819 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE WinTDS_1920 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE WinTDS_2021 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE WinTDS_2122 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE WinTDS_2223 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE WinTDS_2324 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE WinTDS_2425 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
