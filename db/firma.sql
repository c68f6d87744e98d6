-- A company's database as the Optima stand-in (stubs/) and the form read and write it.
CREATE SCHEMA IF NOT EXISTS cdn;
CREATE TABLE IF NOT EXISTS cdn.rachunki (
    bra_rachunekid int PRIMARY KEY, bra_symbol varchar(50), bra_nazwa varchar(100), bra_rachuneknr varchar(50));
CREATE TABLE IF NOT EXISTS cdn.definicjedokumentow (
    ddf_ddfid int PRIMARY KEY, ddf_symbol varchar(20) UNIQUE, ddf_nazwa varchar(100));
CREATE TABLE IF NOT EXISTS cdn.kontrahenci (
    knt_kntid int PRIMARY KEY, knt_kod varchar(50), knt_nazwa1 varchar(250));
-- Whose bank account a number is: podmiottyp 1 a contractor (knt_kntid), 3 an employee (pre_preid).
CREATE TABLE IF NOT EXISTS cdn.schematplatnosci (
    spl_podmiotid int, spl_podmiottyp int, spl_rachuneknr0 varchar(50));
CREATE TABLE IF NOT EXISTS cdn.pracownicy (
    pra_praid int PRIMARY KEY, pra_kod varchar(50));
-- An employee's history records; the current one ends on 2999-12-31.
CREATE TABLE IF NOT EXISTS cdn.pracetaty (
    pre_preid int PRIMARY KEY, pre_praid int, pre_kod varchar(50), pre_nazwisko varchar(100),
    pre_imie1 varchar(50), pre_datado date);
-- What the import stores: KB reports and their entries (kierunek 1 incoming, -1 outgoing).
CREATE TABLE IF NOT EXISTS cdn.bnkraporty (
    brp_brpid serial PRIMARY KEY, brp_braid int, brp_dataotw date, brp_datazam date,
    brp_numerobcy varchar(50), brp_zamkniety int);
CREATE TABLE IF NOT EXISTS cdn.bnkzapisy (
    bzp_bzpid serial PRIMARY KEY, bzp_brpid int, bzp_braid int, bzp_ddfid int, bzp_datadok date,
    bzp_podmiotid int, bzp_podmiottyp int, bzp_rachuneknr varchar(50), bzp_opis text,
    bzp_kierunek int, bzp_kwota numeric(15, 2));
INSERT INTO cdn.definicjedokumentow VALUES (1, 'BP', 'Bank przyjmie'), (2, 'BW', 'Bank wypłaci')
    ON CONFLICT DO NOTHING;
INSERT INTO cdn.kontrahenci VALUES (1, '!NIEOKREŚLONY!', '!NIEOKREŚLONY!') ON CONFLICT DO NOTHING;
