-- Stand-in for the host program's database, mls_data.mdb, as an SQLite file that stubs/OleDb
-- reads: the tables MlsExport reads or drops, with a few sample contacts. lay.sh makes it.
create table tb_gruppi (id integer primary key, nome text);
create table tb_destinatari (id integer primary key, id_grp integer, sel boolean not null default 0
, email text, rgs text, piva text, cog text, nom text, codfis text, ind text, cap text, loc text
, prov text, country text, tel text, fax text, cell text, url text
, campo1 text, campo2 text, campo3 text, campo4 text, campo5 text, campo6 text, campo7 text, campo8 text, campo9 text
, data1 datetime, data2 datetime, data3 datetime, ora1 datetime, ora2 datetime, ora3 datetime);
create table tb_utenti (id integer primary key, nome text);
create table tb_subscribe (id integer primary key, email text);
create table tb_categorie (id integer primary key, nome text);
create table tb_cat_dest (id_cat integer, id_dest integer);

insert into tb_gruppi values (1, 'Customers'), (2, 'Suppliers');
-- Contact 5's group 9 is missing, so the exports that join the groups leave it out.
insert into tb_destinatari (id, id_grp, sel, email, rgs, piva, cog, nom, codfis, ind, cap, loc, prov, country, tel, fax, cell, url, campo1, campo2, data1, ora1) values
 (1, 1, 1, 'mario.rossi@example.com', 'Rossi "Il Forno" srl', '01234567890', 'Rossi', 'Mario', 'RSSMRA70A01H501U', 'Via Roma 1', '00100', 'Roma', 'RM', 'Italy', '06 123456', '06 654321', '333 1234567', 'www.example.com', 'bread', 'vip', '2024-03-01 00:00:00', '1899-12-30 09:30:00'),
 (2, 1, 0, 'anna.bianchi@example.com', 'Bianchi snc', '09876543210', 'Bianchi', 'Anna', NULL, 'Via Po 2', '10100', 'Torino', 'TO', 'Italy', NULL, NULL, '347 7654321', NULL, NULL, NULL, '2023-11-15 00:00:00', NULL),
 (3, 2, 1, 'luca.verdi@example.com', NULL, NULL, 'Verdi', 'Luca', NULL, NULL, NULL, 'Milano', 'MI', 'Italy', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
 (4, 2, 0, 'sales@example.org', 'Example Ltd', 'GB123456789', NULL, NULL, NULL, '1 High Street', 'SW1A 1AA', 'London', NULL, 'United Kingdom', '+44 20 1234 5678', NULL, NULL, 'www.example.org', NULL, NULL, NULL, NULL),
 (5, 9, 1, 'orphan@example.net', NULL, NULL, 'Gialli', 'Paolo', NULL, NULL, NULL, 'Napoli', 'NA', 'Italy', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
insert into tb_utenti values (1, 'admin');
insert into tb_subscribe values (1, 'mario.rossi@example.com');
insert into tb_categorie values (1, 'Bakeries');
insert into tb_cat_dest values (1, 1);
