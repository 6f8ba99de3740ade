-- miscdb\Billinfo.mdb: copied to <data>\OtherData. The yearly Bill<yy><yy> tables are made from
-- Bill0809 by SELECT INTO (frmmain.RecentFilesAndItrForms CREATE_TABLE_BILLINFO); the columns named in Bill_formula
-- (miscdb\others.mdb) are added by ALTER TABLE. frmBill reads BillNo as column 0, BillDate as 3.
CREATE TABLE Bill0809 (BillNo INTEGER, Name TEXT, ReceiptNo TEXT, BillDate TEXT, Cancelled TEXT);
CREATE TABLE DeletedBills (BillNo INTEGER, Name TEXT, ReceiptNo TEXT, BillDate TEXT,
  Cancelled TEXT, Asstyear TEXT);
