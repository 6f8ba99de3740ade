-- miscdb\OthersMain.mdb: the message table that MsgWelrezo reads (frmmain.88/101) and the
-- special-character check (frmmain.79). The message texts are the maker's and are not shipped.
CREATE TABLE Msg (Id INTEGER);
CREATE TABLE SplChars (SplCharacters TEXT, AsciValuesOfSplChar TEXT);
