-- Sample rows to try the programs with (SQL Server stand-in, SQLite). Load after the schema:
--   cat 006_rentelinFrameworkData/Schema.sql stubs/SqlHelper/SampleData.sql | sqlite3 /tmp/melbedor.db
INSERT INTO properties VALUES ('invoice.vatoninvoiceitem', 'False');
INSERT INTO Company VALUES (1, 'Beispiel Verleih GmbH', 'BV');
INSERT INTO Salutation VALUES (1, 'Herr'), (2, 'Frau'), (3, 'Firma');
INSERT INTO Country VALUES (1, 'Deutschland', 1), (2, 'Österreich', 1);
INSERT INTO PaymentCondition VALUES (1, '14 Tage 2% Skonto, 30 Tage netto', 14, 2, 30, 0);
INSERT INTO Address (IdAddress, Number, CustomNumber, Company, IdSalutation, Surname, Firstname, Street, Zip, City, IdCountry, Phone, EMail, Debtornumber, Vendornumber, VatId, IdPaymentCondition) VALUES
 (1, 'A-1001', 'K1001', 'Bühnentechnik Meier', 1, 'Meier', 'Hans', 'Hauptstr. 1', '80331', 'München', 1, '089 123456', 'meier@example.org', '10001', NULL, 'DE123456789', 1),
 (2, 'A-1002', 'K1002', 'Lichtwerk AG', 2, 'Schulz', 'Anna', 'Ringweg 5', '10115', 'Berlin', 1, '030 987654', 'schulz@example.org', '10002', '70002', 'DE987654321', 1),
 (3, 'A-1003', NULL, NULL, 1, 'Huber', 'Franz', 'Gasse 3', '1010', 'Wien', 2, '01 555', 'huber@example.org', NULL, NULL, NULL, NULL),
 (4, 'A-1004', NULL, 'Beispiel Verleih GmbH', 1, 'Lager', 'Lars', 'Werkstr. 9', '50667', 'Köln', 1, NULL, 'lager@example.org', NULL, NULL, NULL, NULL);
INSERT INTO AddressType VALUES (1, 'Kunde'), (2, 'Lieferant'), (3, 'Mitarbeiter');
INSERT INTO Address2AddressType VALUES (1, 1, 1), (2, 2, 1), (3, 2, 2), (4, 3, 1), (5, 4, 3);
INSERT INTO Contact VALUES (1, 1, 2, 'Meier', 'Petra', '089 123457', NULL, 'petra@example.org');
INSERT INTO [User] VALUES (1, 4, 'lars', 'Lager', 'Lars');
INSERT INTO UserRight VALUES (1, 1, 'StockAdjustment');

INSERT INTO VatType VALUES (1, 'Normal'), (2, 'Ermäßigt');
INSERT INTO VatArea VALUES (1, 'Inland');
INSERT INTO VatArea2VatType VALUES (1, 1, 1, 1, 'MwSt 19%', 0.19), (2, 2, 1, 1, 'MwSt 7%', 0.07);
INSERT INTO VatArea2VatType2InvoiceItemType VALUES (1, 1, 1, 0.19), (2, 2, 1, 0.07);
INSERT INTO InvoiceAccount VALUES (1, 'Erlöse Vermietung', '8400', 1), (2, 'Wareneingang', '3400', 2), (3, 'Kasse', '1000', 3);
INSERT INTO VatType2InvoiceAccount VALUES (1, 1, 1, '1776'), (2, 1, 2, '1576');
INSERT INTO VatType2InvoiceAccount2InvoiceItemType VALUES (1, 1, 1, '1776');

INSERT INTO Project VALUES (1, 'P-100', 'Sommerfest', '2024-06-01 00:00:00', '2024-06-03 00:00:00');
INSERT INTO Job VALUES (1, 1, '100-1', 'Aufbau Bühne', '2024-06-01 08:00:00', '2024-06-03 18:00:00', '2024-06-01 07:00:00', '2024-06-03 20:00:00');
INSERT INTO SalesJob VALUES (1, 'AN-100', '2024-05-01 00:00:00');

INSERT INTO Invoice (IdInvoice, Number, CustomNumber, Caption, IdInvoiceType, InvoiceDate, InvoiceSum, VatFactor, IdVatType, IdPaymentCondition, IdAddress, AddressAccount, VatId, IdCompany, IdUser, IdStock, Name1, Street, ZipCode, City, Country) VALUES
 (1, 'R-2024-001', 'R1', 'Sommerfest', 1, '2024-06-05 00:00:00', 595, 19, 1, 1, 1, '10001', 'DE123456789', 1, 1, 1, 'Bühnentechnik Meier', 'Hauptstr. 1', '80331', 'München', 'Deutschland');
INSERT INTO InvoiceItem VALUES (1, 1, 'Bühnenpodest', 1, 1, 0.19, 250, 2, 1, 1, 1, 1, 1);
INSERT INTO InvoicePayment VALUES (1, 1, '1000', '2024-06-10 00:00:00', 595);
INSERT INTO PurchaseInvoice VALUES (1, 'ER-001', 'E1', 'L-4711', 'Kabel', '2024-06-02 00:00:00', 10, 2, 30, 0, 2, 1);
INSERT INTO PurchaseInvoiceItem VALUES (1, 1, 'Kabel 10 m', 4, 12.5, 2, 1, 1);

INSERT INTO Owner VALUES (1, 'Eigenbestand');
INSERT INTO StockTypeCategoryParent VALUES (1, 'Bühne', 1), (2, 'Licht', 2);
INSERT INTO StockTypeCategory VALUES (1, 1, 'Podeste', 1), (2, 2, 'Scheinwerfer', 1);
INSERT INTO StockType (IdStockType, Number, CustomNumber, Caption, Barcode, IdStockTypeCategory, IdOwner, PurchasePrice, SalesPrice, LeasePrice, SubHirePrice, ImputedPrice) VALUES (1, 'ST-1', 'POD2x1', 'Bühnenpodest 2x1 m', '4000001000011', 1, 1, 300, 450, 25, 20, 5),
 (2, 'ST-2', 'PAR64', 'PAR 64 Scheinwerfer', '4000001000028', 2, 1, 120, 180, 8, 6, 2);
INSERT INTO StockItem VALUES (1, 1, '@si0001', 'SN-0001', 'INV-0001'), (2, 1, '@si0002', 'SN-0002', 'INV-0002'), (3, 2, '@si0003', 'SN-0003', 'INV-0003');
INSERT INTO StockType2JobGroup VALUES (1, 1, 'Bühne', 1);
INSERT INTO StockType2Job VALUES (1, 1, 1, 1, 1, 6, 2, 25, 1);
INSERT INTO ServiceType VALUES (1, 'Wartung'), (2, 'Reparatur');
INSERT INTO StockTypeService VALUES (1, 3, 'Lampe tauschen', '2024-06-04 00:00:00', 0, 15);
INSERT INTO ServiceType2StockTypeService VALUES (1, 2, 1);
INSERT INTO PriceList VALUES (1, 'Standard');
INSERT INTO PriceListItem VALUES (1, 1, 1, 450, 25), (2, 1, 2, 180, 8);
