-- The Netrudder database: the Settings table that Setting maps, with one enabled row for each
-- setting of NetrudderSettings.
CREATE TABLE dbo.Settings (
    Id INTEGER PRIMARY KEY,
    Name VARCHAR(50) NOT NULL,
    Description VARCHAR(500) NOT NULL,
    Value SQL_VARIANT NOT NULL,
    Enabled BIT NOT NULL
);

INSERT INTO dbo.Settings (Id, Name, Description, Value, Enabled) VALUES
    (1, 'Copyright', 'Copyright holder', 'NetRudder', 1),
    (2, 'Active', 'Whether the program is active', 1, 1),
    (3, 'Lattitude', 'Latitude in decimal degrees', 11.624495, 1),
    (4, 'Longitude', 'Longitude in decimal degrees', 165.552378, 1),
    (5, 'Year', 'Year', 2008, 1);
