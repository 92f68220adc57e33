-- The database that rentelin.Framework.Data.DataService works on, in its plainest working form (SQLite
-- types; SQL Server is replaced by the stand-in in stubs/SqlHelper). Every table and column that the
-- parts' SQL and object model name. Load into a fresh file:  sqlite3 melbedor.db < Schema.sql
-- (or DataService.ExecuteNonQuery(File.ReadAllText("Schema.sql")) on an empty file).

CREATE TABLE properties (name TEXT PRIMARY KEY, Value TEXT);
CREATE TABLE Company (IdCompany INTEGER PRIMARY KEY, Caption TEXT, Token TEXT);
CREATE TABLE Salutation (IdSalutation INTEGER PRIMARY KEY, Caption TEXT);
CREATE TABLE Country (IdCountry INTEGER PRIMARY KEY, Caption TEXT, IdAddressFormat INTEGER);
CREATE TABLE Address (IdAddress INTEGER PRIMARY KEY, Number TEXT, CustomNumber TEXT, Company TEXT, Name2 TEXT, IdSalutation INTEGER, Surname TEXT, Firstname TEXT, Street TEXT, Zip TEXT, City TEXT, State TEXT, IdCountry INTEGER, Phone TEXT, PhoneCompany TEXT, PhonePrivate TEXT, PhoneMobile TEXT, Fax TEXT, EMail TEXT, Birthdate DATETIME, Comment TEXT, Debtornumber TEXT, Vendornumber TEXT, VatId TEXT, IdPaymentCondition INTEGER, WWWAdress TEXT, MiddleName TEXT, County TEXT, Custom1 TEXT, Custom2 TEXT, Custom3 TEXT, Custom4 TEXT, Custom5 TEXT);
CREATE TABLE AddressType (IdAddressType INTEGER PRIMARY KEY, Caption TEXT);
CREATE TABLE Address2AddressType (IdAddress2AddressType INTEGER PRIMARY KEY, IdAddress INTEGER, IdAddressType INTEGER);
CREATE TABLE Contact (IdContact INTEGER PRIMARY KEY, IdAddress INTEGER, IdSalutation INTEGER, Surname TEXT, Firstname TEXT, Phone TEXT, Fax TEXT, EMail TEXT);
CREATE TABLE [User] (IdUser INTEGER PRIMARY KEY, IdAddress INTEGER, Loginname TEXT, Surname TEXT, Firstname TEXT);
CREATE TABLE UserRight (IdUserRight INTEGER PRIMARY KEY, IdUser INTEGER, UserRight TEXT);
CREATE TABLE PaymentCondition (IdPaymentCondition INTEGER PRIMARY KEY, Caption TEXT, FirstDays INTEGER, FirstPercent FLOAT, NextDays INTEGER, NextPercent FLOAT);

CREATE TABLE VatType (IdVatType INTEGER PRIMARY KEY, Caption TEXT);
CREATE TABLE VatArea (IdVatArea INTEGER PRIMARY KEY, Caption TEXT);
CREATE TABLE VatArea2VatType (idVatArea2VatType INTEGER PRIMARY KEY, IdVatType INTEGER, IdVatArea INTEGER, IdCountry INTEGER, Caption TEXT, Value FLOAT);
CREATE TABLE VatArea2VatType2InvoiceItemType (IdVatArea2VatType2InvoiceItemType INTEGER PRIMARY KEY, idVatArea2VatType INTEGER, IdInvoiceItemType INTEGER, Value FLOAT);
CREATE TABLE InvoiceAccount (IdInvoiceAccount INTEGER PRIMARY KEY, Caption TEXT, Account TEXT, IdInvoiceAccountType INTEGER);
CREATE TABLE VatType2InvoiceAccount (IdVatType2InvoiceAccount INTEGER PRIMARY KEY, IdVatType INTEGER, IdInvoiceAccount INTEGER, VatAccount TEXT);
CREATE TABLE VatType2InvoiceAccount2InvoiceItemType (IdVatType2InvoiceAccount2InvoiceItemType INTEGER PRIMARY KEY, IdVatType2InvoiceAccount INTEGER, IdInvoiceItemType INTEGER, VatAccount TEXT);

CREATE TABLE Invoice (IdInvoice INTEGER PRIMARY KEY, Number TEXT, CustomNumber TEXT, Caption TEXT, IdInvoiceType INTEGER, InvoiceDate DATETIME, InvoiceSum DECIMAL, VatFactor FLOAT, IdVatType INTEGER, IdPaymentCondition INTEGER, IdAddress INTEGER, AddressAccount TEXT, VatId TEXT, IdCompany INTEGER, IdUser INTEGER, IdStock INTEGER, Name1 TEXT, Name2 TEXT, Street TEXT, ZipCode TEXT, City TEXT, State TEXT, Country TEXT);
CREATE TABLE InvoiceItem (IdInvoiceItem INTEGER PRIMARY KEY, IdInvoice INTEGER, Caption TEXT, IdInvoiceAccount INTEGER, IdInvoiceItemType INTEGER, TaxFactor FLOAT, Price DECIMAL, Factor FLOAT, CommitmentDays FLOAT, AllowanceFactor FLOAT, IdProject INTEGER, IdSalesJob INTEGER, IdJob INTEGER);
CREATE TABLE InvoicePayment (IdInvoicePayment INTEGER PRIMARY KEY, IdInvoice INTEGER, CashAccount TEXT, AmountDate DATETIME, Amount DECIMAL);
CREATE TABLE PurchaseInvoice (IdPurchaseInvoice INTEGER PRIMARY KEY, Number TEXT, CustomNumber TEXT, DocumentNumber TEXT, Caption TEXT, DocumentDate DATETIME, FirstPaymentDays INTEGER, FirstPaymentDiscount FLOAT, SecondPaymentDays INTEGER, SecondPaymentDiscount FLOAT, IdAddressCreditor INTEGER, IdUserArranger INTEGER);
CREATE TABLE PurchaseInvoiceItem (IdPurchaseInvoiceItem INTEGER PRIMARY KEY, IdPurchaseInvoice INTEGER, Caption TEXT, Factor FLOAT, Uniteprice DECIMAL, IdInvoiceAccount INTEGER, IdInvoiceItemType INTEGER, IdVatType INTEGER);
CREATE TABLE PurchaseInvoiceItemAssignment (IdPurchaseInvoiceItemAssignment INTEGER PRIMARY KEY, IdPurchaseInvoiceItemAssignmentLink INTEGER, IdPurchaseInvoiceItem INTEGER, Caption TEXT, Quantity FLOAT, Unitprice DECIMAL, IdInvoiceAccount INTEGER, IdInvoiceItemType INTEGER);

CREATE TABLE Project (IdProject INTEGER PRIMARY KEY, Number TEXT, Caption TEXT, StartDate DATETIME, EndDate DATETIME);
CREATE TABLE Job (IdJob INTEGER PRIMARY KEY, IdProject INTEGER, Number TEXT, Caption TEXT, StartDate DATETIME, EndDate DATETIME, DayTimeOut DATETIME, DayTimeDelayBack DATETIME);
CREATE TABLE SalesJob (IdSalesJob INTEGER PRIMARY KEY, Number TEXT, DocumentDate DATETIME);

CREATE TABLE Owner (IdOwner INTEGER PRIMARY KEY, Caption TEXT);
CREATE TABLE StockTypeCategoryParent (IdStockTypeCategoryParent INTEGER PRIMARY KEY, Caption TEXT, SortPosition INTEGER);
CREATE TABLE StockTypeCategory (IdStockTypeCategory INTEGER PRIMARY KEY, IdStockTypeCategoryParent INTEGER, Caption TEXT, SortPosition INTEGER);
CREATE TABLE StockType (IdStockType INTEGER PRIMARY KEY, Number TEXT, CustomNumber TEXT, Caption TEXT, Barcode TEXT, IdStockTypeCategory INTEGER, IdOwner INTEGER, PurchasePrice DECIMAL, SalesPrice DECIMAL, LeasePrice DECIMAL, SubHirePrice DECIMAL, ImputedPrice DECIMAL, InventoryBase INTEGER, Inventory INTEGER, StorageLocation TEXT, Height FLOAT, Width FLOAT, Depth FLOAT, Weight FLOAT, RealPower FLOAT, ApparentPower FLOAT);
CREATE TABLE StockTypeExtension (IdStockTypeExtension INTEGER PRIMARY KEY, IdStockType INTEGER, Custom1 TEXT, Custom2 TEXT, Custom3 TEXT, Custom4 TEXT, Custom5 TEXT);
CREATE TABLE StockItem (IdStockItem INTEGER PRIMARY KEY, IdStockType INTEGER, Barcode TEXT, Serialnumber TEXT, Inventorynumber TEXT);
CREATE TABLE StockType2JobGroup (IdStockType2JobGroup INTEGER PRIMARY KEY, IdJob INTEGER, Caption TEXT, SortOrder INTEGER);
CREATE TABLE StockType2Job (IdStockType2Job INTEGER PRIMARY KEY, IdJob INTEGER, IdStockType INTEGER, IdStockType2JobGroup INTEGER, IdStockType2JobType INTEGER, Factor FLOAT, CommitmentDays FLOAT, RentalPrice DECIMAL, AllowanceFactor FLOAT);
CREATE TABLE ServiceType (IdServiceType INTEGER PRIMARY KEY, Caption TEXT);
CREATE TABLE StockTypeService (IdStockTypeService INTEGER PRIMARY KEY, IdStockItem INTEGER, Caption TEXT, StartDate DATETIME, Closed BIT, Price DECIMAL);
CREATE TABLE ServiceType2StockTypeService (IdServiceType2StockTypeService INTEGER PRIMARY KEY, IdServiceType INTEGER, IdStockTypeService INTEGER);
CREATE TABLE PriceList (IdPriceList INTEGER PRIMARY KEY, Caption TEXT);
CREATE TABLE PriceListItem (IdPriceListItem INTEGER PRIMARY KEY, IdPriceList INTEGER, IdStockType INTEGER, SalesPrice DECIMAL, LeasePrice DECIMAL);
CREATE TABLE ShortCut (IdShortCut INTEGER PRIMARY KEY, IdObject INTEGER, IdShortCutObjectType INTEGER, FilePath TEXT, Filename TEXT);

-- Stored procedures and functions, served by the SQL Server stand-in: Parameters in call order;
-- Body runs with them bound, EXEC(...) builds the statement from them first (dynamic SQL);
-- a function dbo.Name(a, b) is put in place as (Body).
CREATE TABLE StoredProcedures (Name TEXT PRIMARY KEY, Parameters TEXT, Body TEXT);
INSERT INTO StoredProcedures VALUES ('GetVatFactor', '@IdVatType INT, @IdInvoiceItemType INT',
 'SELECT SUM(gvf.Value) FROM VatArea2VatType2InvoiceItemType gvf INNER JOIN VatArea2VatType gva ON gva.idVatArea2VatType = gvf.idVatArea2VatType WHERE gva.IdVatType = @IdVatType AND gvf.IdInvoiceItemType = @IdInvoiceItemType');
INSERT INTO StoredProcedures VALUES ('guimdAddress', '@Top NVARCHAR(20), @Where NVARCHAR(4000), @OrderBy NVARCHAR(400), @Flag1 INT, @Flag2 INT',
 'EXEC(''SELECT '' || IFNULL(@Top, '''') || '' Address.IdAddress, Address.Number, Address.CustomNumber, Address.Company, Address.Surname, Address.Firstname, Address.Street, Address.Zip, Address.City, Address.Phone, Address.PhoneMobile, Address.EMail, (SELECT GROUP_CONCAT(AddressType.Caption, '''', '''') FROM Address2AddressType INNER JOIN AddressType ON AddressType.IdAddressType = Address2AddressType.IdAddressType WHERE Address2AddressType.IdAddress = Address.IdAddress) AS Typ FROM Address LEFT OUTER JOIN Contact ON Contact.IdAddress = Address.IdAddress WHERE 1 = 1 '' || IFNULL(@Where, '''') || '' GROUP BY Address.IdAddress '' || IFNULL(@OrderBy, ''''))');
INSERT INTO StoredProcedures VALUES ('guimdEditAddress', '@IdAddress INT, @Fieldname NVARCHAR(100), @Value NVARCHAR(4000)',
 'EXEC(''UPDATE Address SET ['' || REPLACE(@Fieldname, '']'', '''') || ''] = @Value WHERE IdAddress = @IdAddress'')');
INSERT INTO StoredProcedures VALUES ('guimdAddressType', '@Where NVARCHAR(4000), @OrderBy NVARCHAR(400)',
 'EXEC(''SELECT AddressType.IdAddressType, AddressType.Caption FROM AddressType '' || IFNULL(@Where, '''') || '' '' || IFNULL(@OrderBy, ''''))');
INSERT INTO StoredProcedures VALUES ('guimdStockTypeService', '@Where NVARCHAR(4000), @OrderBy NVARCHAR(400)',
 'EXEC(''SELECT StockTypeService.IdStockTypeService, StockTypeService.StartDate, StockTypeService.Caption, StockType.Caption AS StockType, StockItem.Serialnumber, StockTypeService.Closed, StockTypeService.Price FROM StockTypeService LEFT OUTER JOIN StockItem ON StockItem.IdStockItem = StockTypeService.IdStockItem LEFT OUTER JOIN StockType ON StockType.IdStockType = StockItem.IdStockType LEFT OUTER JOIN ServiceType2StockTypeService ON ServiceType2StockTypeService.IdStockTypeService = StockTypeService.IdStockTypeService '' || IFNULL(@Where, '''') || '' GROUP BY StockTypeService.IdStockTypeService '' || IFNULL(@OrderBy, ''''))');
INSERT INTO StoredProcedures VALUES ('ScanSimShowStockType', '@Search NVARCHAR(100)',
 'SELECT IdStockType, Barcode, Number, Caption FROM StockType WHERE Number LIKE @Search OR Caption LIKE @Search OR Barcode LIKE @Search ORDER BY Caption');
INSERT INTO StoredProcedures VALUES ('ScanSimShowJobs', '@Search NVARCHAR(100)',
 'SELECT Job.IdJob, Job.Number AS Barcode, Job.Number, Job.Caption, Project.Caption AS Project FROM Job LEFT OUTER JOIN Project ON Project.IdProject = Job.IdProject WHERE Job.Number LIKE @Search OR Job.Caption LIKE @Search ORDER BY Job.Number');
INSERT INTO StoredProcedures VALUES ('GetGlobalProperty', '@Name NVARCHAR(100)',
 'SELECT Value FROM properties WHERE name = @Name');
INSERT INTO StoredProcedures VALUES ('SetGlobalProperty', '@Name NVARCHAR(100), @Value NTEXT',
 'INSERT OR REPLACE INTO properties (name, Value) VALUES (@Name, @Value)');
INSERT INTO StoredProcedures VALUES ('omGetUser', '@IdUser INT', 'SELECT IdUser, Loginname, Surname, Firstname FROM [User] WHERE IdUser = @IdUser');
INSERT INTO StoredProcedures VALUES ('omGetUserByLogin', '@Loginname NVARCHAR(100)', 'SELECT IdUser FROM [User] WHERE Loginname = @Loginname');
INSERT INTO StoredProcedures VALUES ('omUserHasRight', '@IdUser INT, @UserRight NVARCHAR(50)', 'SELECT COUNT(*) FROM UserRight WHERE IdUser = @IdUser AND UserRight = @UserRight');
INSERT INTO StoredProcedures VALUES ('omGetAddress', '@IdAddress INT', 'SELECT * FROM Address WHERE IdAddress = @IdAddress');
INSERT INTO StoredProcedures VALUES ('omGetPaymentCondition', '@IdPaymentCondition INT', 'SELECT * FROM PaymentCondition WHERE IdPaymentCondition = @IdPaymentCondition');
INSERT INTO StoredProcedures VALUES ('TextExportValidate', '@IdInvoices NVARCHAR(4000), @IdInvoicePayments NVARCHAR(4000)',
 'SELECT Invoice.InvoiceSum, Invoice.AddressAccount, Invoice.CustomNumber, (SELECT COUNT(IdInvoiceItem) FROM InvoiceItem ii WHERE ii.IdInvoice = Invoice.IdInvoice) AS InvoiceItemCount, (SELECT ''True'' WHERE NOT EXISTS (SELECT IdInvoiceItem FROM InvoiceItem ii INNER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = ii.IdInvoiceAccount AND VatType2InvoiceAccount.IdVatType = Invoice.IdVatType WHERE ii.IdInvoice = Invoice.IdInvoice)) AS MissingInvoiceAccount FROM Invoice WHERE '','' || @IdInvoices || '','' LIKE ''%,'' || Invoice.IdInvoice || '',%'' OR Invoice.IdInvoice IN (SELECT IdInvoice FROM InvoicePayment WHERE '','' || @IdInvoicePayments || '','' LIKE ''%,'' || IdInvoicePayment || '',%'')');
INSERT INTO StoredProcedures VALUES ('TextExportInvoices', '@IdInvoices NVARCHAR(4000), @UseCustomNumber BIT, @VatOnInvoiceItem BIT',
 'SELECT CASE WHEN @VatOnInvoiceItem = 1 THEN VatType2InvoiceAccount2InvoiceItemType.VatAccount ELSE VatType2InvoiceAccount.VatAccount END AS VatAccount, CASE WHEN @VatOnInvoiceItem = 1 THEN InvoiceItem.TaxFactor * 100 ELSE Invoice.VatFactor END AS VatFactor, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent, Invoice.AddressAccount, Invoice.IdInvoiceType, Invoice.VatId, Invoice.Number, Invoice.CustomNumber, Invoice.InvoiceDate, Invoice.Caption, IFNULL(SUM(ROUND(InvoiceItem.Price * InvoiceItem.Factor * InvoiceItem.CommitmentDays * InvoiceItem.AllowanceFactor, 2)), 0) AS Price FROM Invoice LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition LEFT OUTER JOIN InvoiceItem ON InvoiceItem.IdInvoice = Invoice.IdInvoice LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND VatType2InvoiceAccount.IdVatType = Invoice.IdVatType LEFT OUTER JOIN VatType2InvoiceAccount2InvoiceItemType ON VatType2InvoiceAccount2InvoiceItemType.IdVatType2InvoiceAccount = VatType2InvoiceAccount.IdVatType2InvoiceAccount AND VatType2InvoiceAccount2InvoiceItemType.IdInvoiceItemType = InvoiceItem.IdInvoiceItemType WHERE '','' || @IdInvoices || '','' LIKE ''%,'' || Invoice.IdInvoice || '',%'' GROUP BY Invoice.IdInvoice, CASE WHEN @VatOnInvoiceItem = 1 THEN VatType2InvoiceAccount2InvoiceItemType.VatAccount ELSE VatType2InvoiceAccount.VatAccount END, CASE WHEN @VatOnInvoiceItem = 1 THEN InvoiceItem.TaxFactor ELSE 0 END ORDER BY CASE WHEN @UseCustomNumber = 1 THEN Invoice.CustomNumber ELSE Invoice.Number END');
INSERT INTO StoredProcedures VALUES ('TextExportPayments', '@IdInvoicePayments NVARCHAR(4000), @UseCustomNumber BIT',
 'SELECT Invoice.VatFactor, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent, Invoice.AddressAccount, Invoice.IdInvoiceType, Invoice.VatId, Invoice.Number, Invoice.CustomNumber, InvoicePayment.AmountDate AS InvoiceDate, Invoice.Caption, IFNULL(InvoicePayment.Amount, 0) * -1 AS Price, InvoicePayment.CashAccount FROM InvoicePayment INNER JOIN Invoice ON Invoice.IdInvoice = InvoicePayment.IdInvoice INNER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition WHERE '','' || @IdInvoicePayments || '','' LIKE ''%,'' || InvoicePayment.IdInvoicePayment || '',%'' ORDER BY CASE WHEN @UseCustomNumber = 1 THEN Invoice.CustomNumber ELSE Invoice.Number END');
-- Office toolbar (014): its object model reads and pickers.
INSERT INTO StoredProcedures VALUES ('omGetCountry', '@IdCountry INT', 'SELECT Caption, IdAddressFormat FROM Country WHERE IdCountry = @IdCountry');
INSERT INTO StoredProcedures VALUES ('omGetSalutation', '@IdSalutation INT', 'SELECT Caption FROM Salutation WHERE IdSalutation = @IdSalutation');
INSERT INTO StoredProcedures VALUES ('omGetAddressType', '@IdAddressType INT', 'SELECT IdAddressType, Caption FROM AddressType WHERE IdAddressType = @IdAddressType');
INSERT INTO StoredProcedures VALUES ('omGetStockType', '@IdStockType INT', 'SELECT * FROM StockType WHERE IdStockType = @IdStockType');
INSERT INTO StoredProcedures VALUES ('omGetStockTypeCategory', '@IdStockTypeCategory INT', 'SELECT IdStockTypeCategoryParent, Caption FROM StockTypeCategory WHERE IdStockTypeCategory = @IdStockTypeCategory');
INSERT INTO StoredProcedures VALUES ('omGetOwner', '@IdOwner INT', 'SELECT Caption FROM Owner WHERE IdOwner = @IdOwner');
INSERT INTO StoredProcedures VALUES ('omGetStockTypeExtensions', '@IdStockType INT', 'SELECT * FROM StockTypeExtension WHERE IdStockType = @IdStockType');
INSERT INTO StoredProcedures VALUES ('omGetJob', '@IdJob INT', 'SELECT * FROM Job WHERE IdJob = @IdJob');
INSERT INTO StoredProcedures VALUES ('omGetProject', '@IdProject INT', 'SELECT * FROM Project WHERE IdProject = @IdProject');
INSERT INTO StoredProcedures VALUES ('omGetStockTypeService', '@IdStockTypeService INT', 'SELECT * FROM StockTypeService WHERE IdStockTypeService = @IdStockTypeService');
INSERT INTO StoredProcedures VALUES ('omSaveShortCut', '@IdObject INT, @IdShortCutObjectType INT, @FilePath NVARCHAR(400), @Filename NVARCHAR(400)',
 'INSERT INTO ShortCut (IdObject, IdShortCutObjectType, FilePath, Filename) VALUES (@IdObject, @IdShortCutObjectType, @FilePath, @Filename); SELECT last_insert_rowid()');
INSERT INTO StoredProcedures VALUES ('guimdStockType', '@Search NVARCHAR(100)',
 'SELECT IdStockType, Number, CustomNumber, Caption FROM StockType WHERE Number LIKE @Search OR CustomNumber LIKE @Search OR Caption LIKE @Search ORDER BY Caption');
INSERT INTO StoredProcedures VALUES ('guimdJob', '@Search NVARCHAR(100)',
 'SELECT Job.IdJob, Job.Number, Job.Caption, Project.Caption AS Project, Job.StartDate FROM Job LEFT OUTER JOIN Project ON Project.IdProject = Job.IdProject WHERE Job.Number LIKE @Search OR Job.Caption LIKE @Search OR Project.Caption LIKE @Search ORDER BY Job.StartDate, Job.Number');
INSERT INTO StoredProcedures VALUES ('guimdProject', '@Search NVARCHAR(100)',
 'SELECT IdProject, Number, Caption, StartDate, EndDate FROM Project WHERE Number LIKE @Search OR Caption LIKE @Search ORDER BY StartDate, Number');
