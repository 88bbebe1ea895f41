-- The local database (SQLite syntax; the build makes local.sdf from it): the units that the user
-- saved, and local settings.
CREATE TABLE SAVED_SIGNATURES (id INTEGER PRIMARY KEY AUTOINCREMENT, signature NVARCHAR(200), signature_id INT, created_on DATETIME);
CREATE TABLE DEFAULT_VALUES (name NVARCHAR(50) PRIMARY KEY, value NVARCHAR(200));
