-- miscdb\Employee.mdb: the employer master of Form 16 (frmform16.RecordButtonsAndFormEvents), copied to the user folder.
-- Fields 0 to 8 are read and written by position into txtemployernam(0..8) (5 is skipped).
CREATE TABLE detail (name TEXT, address TEXT, tan TEXT, pan TEXT, tds_circle TEXT,
  designation_of_employee TEXT, person_name TEXT, person_fathers_name TEXT, person_designation TEXT,
  id INTEGER PRIMARY KEY AUTOINCREMENT, grid_bank TEXT, grid_date TEXT, bsr_code TEXT, chq_no TEXT,
  Q1 TEXT, Q2 TEXT, Q3 TEXT, Q4 TEXT, CIT_Address TEXT, CIT_City TEXT, CIT_Pincode TEXT);
