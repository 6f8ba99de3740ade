-- miscdb\DBTemplate.mdb and miscdb\MIS.mdb: empty databases. New MIS databases are copied from
-- DBTemplate and built by the program's own DDL (CreateDBByCopyingTemplateDB, createfieldsmis).
VACUUM;
