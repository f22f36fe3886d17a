-- Stand-in database for the SQL Server one that the page reads: the table and columns of its SELECT.
CREATE TABLE SystemSettings (Version TEXT, BuildNo INTEGER);
INSERT INTO SystemSettings (Version, BuildNo) VALUES ('1.0', 1);
