-- The firmware release table of the firmware database window (DatabaseUpdater), in SQL Server.
-- The columns stand in the order that the window's INSERT gives its values.
-- Run once against the database that App.config's SolbeVioFirmware connection string names, e.g.
--   sqlcmd -S localhost -E -Q "CREATE DATABASE SolbeVioFirmware"
--   sqlcmd -S localhost -E -d SolbeVioFirmware -i SolbeVioFirmware.sql
CREATE TABLE SolbeVioFirmware (
    FriendlyName varchar(50)    NOT NULL,
    IDNString    varchar(20)    NOT NULL,
    ReleaseDate  date           NOT NULL,
    Version      varchar(10)    NOT NULL,
    Notes        nvarchar(4000) NULL,
    CONSTRAINT PK_SolbeVioFirmware PRIMARY KEY (FriendlyName, Version)
);
