-- The tester's Access tables that part 034's Module1.ReadTestAccessDB reads, as SQLite tables.
CREATE TABLE Assets ([Asset Key] INTEGER PRIMARY KEY, [Asset ID] TEXT, Description TEXT);
CREATE TABLE [Asset Tests] ([Test ID] INTEGER PRIMARY KEY, [Asset ID] INTEGER, [Test Date] DATETIME, User TEXT, Comments TEXT, [Passed Test] INTEGER);
CREATE TABLE [Asset Test Records] ([Test ID] INTEGER, [Test Type] TEXT, Value TEXT, Unit TEXT, [Passed Test] INTEGER);
