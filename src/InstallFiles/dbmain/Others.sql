-- dbmain\Others_<yy><yy>.mdb, one per assessment year (ConOtherAY): year-change and conversion
-- definitions and the year's form layouts. Their rows are the maker's content and are not
-- shipped: the tables are empty. The build adds the VersionDetails.batchno that
-- check_mdb_version (ModFilter.MdbVersionCheck) expects for the year.
CREATE TABLE VersionDetails (batchno TEXT, versionKey TEXT);

CREATE TABLE yearchdel (action TEXT, windowname TEXT, category TEXT, listtext TEXT,
  arguement TEXT, Miscellaneous TEXT, GST TEXT);
CREATE TABLE yearchange (oldindex TEXT, oldwindowname TEXT, oldcolumn TEXT, newindex TEXT,
  newwindowname TEXT, newcolumn TEXT, status TEXT, Updated TEXT, GST TEXT, forms TEXT,
  PrevIpIdentity TEXT, arindexposition TEXT, listtext TEXT, msg TEXT, [values] TEXT,
  headstartrow TEXT, Arguments TEXT);
CREATE TABLE XML_converter (code TEXT, Description TEXT, List_items TEXT, Month TEXT);
CREATE TABLE ver_mc (windowname TEXT, fileversion TEXT, status TEXT, exeversion TEXT,
  ordercol NUMERIC, row TEXT, [column] TEXT, NewWindow TEXT, NewRow TEXT, newcol TEXT, value TEXT,
  Arguments TEXT, PFAfterVC TEXT, newvalue TEXT, listtext TEXT);

-- The form list items, read in UNION ALL with listitemsfrm of UserList.mdb (frmforms.frm): the
-- columns of the listitemsfrm that DoDataPathOTP_UserlistMdb creates, in its order.
CREATE TABLE listitemsfrm1 (mainfieldname TEXT, [index] TEXT, fieldname TEXT, input TEXT,
  category TEXT, inputvalidation TEXT, formulaflow TEXT, condition TEXT, single TEXT, status TEXT,
  Forms TEXT, From_Year NUMERIC, To_Year NUMERIC, VCDone TEXT, BatchNum REAL, Extra1 TEXT,
  Extra2 TEXT, Extra3 TEXT, Extra4 TEXT, Extra5 TEXT);
-- The 3CD list of the same layout, from 2007-2008 on (CheckAndCreateExtraFieldsToDBOthers,
-- frmmain.DbFieldsAndAutoRegistration).
CREATE TABLE listitemsfrm3cd (mainfieldname TEXT, [index] TEXT, fieldname TEXT, input TEXT,
  category TEXT, inputvalidation TEXT, formulaflow TEXT, condition TEXT, single TEXT, status TEXT,
  Forms TEXT, From_Year NUMERIC, To_Year NUMERIC, VCDone TEXT, BatchNum REAL, Extra1 TEXT,
  Extra2 TEXT, Extra3 TEXT, Extra4 TEXT, Extra5 TEXT);

-- Form layouts read by dataforforms_30 (modFunction2.PdfPagesAndFormsData) and RecreateMIS (modFunction2.OtherRecreateDetails).
CREATE TABLE Form1 (slno NUMERIC, Label2d TEXT, Forms TEXT, mistable TEXT, miscol TEXT,
  missubcol TEXT, misdatatype TEXT, misorder NUMERIC);
CREATE TABLE Form10B (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT,
  coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_10B TEXT);
CREATE TABLE Form29B (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT,
  coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_29B TEXT);
CREATE TABLE Form3CEB (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT,
  coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_F3CEB TEXT);
CREATE TABLE FormBB (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT,
  coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_BB TEXT);
-- Per-form settings that frmforms_table_get reads (modFunction2); the rows are the maker's.
CREATE TABLE frmforms (form_name TEXT COLLATE NOCASE, DATA TEXT, LIST TEXT, LBLTABLE TEXT, DOTFILE TEXT, PDFFILE TEXT, PROCEDURE_NUM TEXT, XMLTEMPLATE TEXT, REF_TABLE TEXT);
-- Further form layouts that the code names (empty, as above): Form 29C and 10BB (frmmain.OtherFormEReturns reads
-- the XML_ column of the e-return, modFunction4.OtherFormsAndItrSwitch the paper form), 10E (frmmain.ExportAndFormMenus), 67
-- (frmmain.OtherFormsAndFileSubmenus), and the GST returns (OtherForms_showClick_event, OtherFormEReturnGeneration;
-- FORMGSTR3 is also made with the _LIA, _SETOFF and _REF columns, frmmain.GstReturnMenus).
CREATE TABLE Form29C (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_29C TEXT);
CREATE TABLE FORM10BB (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_10BB TEXT);
CREATE TABLE Form10E (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE Form67 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE FORMGSTR1 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR1 TEXT);
CREATE TABLE FORMGSTR1A (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR1A TEXT);
CREATE TABLE FORMGSTR1IFF (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT);
CREATE TABLE FORMGSTR2 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR2 TEXT);
CREATE TABLE FORMGSTR3 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR3 TEXT, XML_GSTR3_LIA TEXT, XML_GSTR3_SETOFF TEXT, XML_GSTR3_REF TEXT);
CREATE TABLE FORMGSTR3B (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR3B TEXT);
CREATE TABLE FORMGSTR4 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR4 TEXT);
CREATE TABLE FORMGSTR5 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR5 TEXT);
CREATE TABLE FORMGSTR6 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR6 TEXT);
CREATE TABLE FORMGSTR7 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR7 TEXT);
CREATE TABLE FORMGSTR8 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR8 TEXT);
CREATE TABLE FORMGSTR9 (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR9 TEXT);
CREATE TABLE FORMGSTR9A (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR9A TEXT);
CREATE TABLE FORMGSTR9C (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTR9C TEXT);
CREATE TABLE FORMGSTRCMP (slno NUMERIC, label2d TEXT, formula2d TEXT, replaceforzero TEXT, coma TEXT, sortcol TEXT, GetPR TEXT, Schedules TEXT, Flex_table TEXT, forms TEXT, XML_GSTRCMP TEXT);
