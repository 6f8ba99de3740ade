-- miscdb\OthersMain.mdb: the message table that MsgWelrezo reads (frmmain.DataPathAndProfile, frmmain.MouseAndWheelEvents) and the
-- special-character check (frmmain.SoftwareUpdates). The message texts are the maker's and are not shipped.
-- Read by position (modTB): 0 the id, 1 the text, 2 the MsgBoxStyle number, 3 the title.
CREATE TABLE Msg (Id INTEGER, MsgText TEXT, MsgStyle INTEGER, MsgTitle TEXT);
CREATE TABLE SplChars (SplCharacters TEXT, AsciValuesOfSplChar TEXT);
