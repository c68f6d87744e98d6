-- The configuration database: the companies that the program imports into, and its status log.
CREATE SCHEMA IF NOT EXISTS cdn;
CREATE SCHEMA IF NOT EXISTS dbo;
CREATE TABLE IF NOT EXISTS cdn.bazy (
    baz_nazwa varchar(100) PRIMARY KEY,  -- the company's name, shown in the form
    baz_baza  varchar(100) NOT NULL      -- its PostgreSQL database (db/firma.sql)
);
CREATE TABLE IF NOT EXISTS dbo.jk_stat (
    stat_id         serial PRIMARY KEY,
    stat_aplikacja  varchar(100),
    stat_stanowisko varchar(100),
    stat_opis       text,
    stat_data       timestamp DEFAULT now()
);
