-- Schema of the program's Access database for the stand-in in stubs/OleDb: only the tables and
-- columns that the program names.
CREATE TABLE PIJKW_VERSIO (VERSIO REAL);
CREATE TABLE PIJKW_USERS (VERSIO REAL);
CREATE TABLE COMPTES_BANC (CODI_CB TEXT);
