-- The database's tables, as the program's SQL names them. data_waznosci holds a date
-- (yyyy-MM-dd) or "INFT" for a pass that never expires; zdjecie is the photo's file.
CREATE TABLE Dane (
    numer_przepustki TEXT,
    imie_i_nazwisko TEXT,
    firma TEXT,
    data_waznosci TEXT,
    zdjecie TEXT
);
CREATE TABLE Rejestr (
    Data TEXT,
    Numer_przepustki TEXT,
    Status TEXT
);
