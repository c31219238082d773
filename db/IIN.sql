-- IIN.mdb: staff names (hygienists and doctors) that 002 reads.
CREATE TABLE PERSON (
    KANRI_ID INTEGER PRIMARY KEY,
    MEISYO TEXT
);
