-- Seed of the SQL Server stand-in: Northwind's tables with their column names and types, and a
-- few rows of this project's own making. Run through the stand-in's engine at each start.
CREATE TABLE Categories (CategoryID int IDENTITY (1, 1) NOT NULL, CategoryName nvarchar (15) NOT NULL,
    Description ntext NULL, CONSTRAINT PK_Categories PRIMARY KEY CLUSTERED (CategoryID))
CREATE TABLE Customers (CustomerID nchar (5) NOT NULL, CompanyName nvarchar (40) NOT NULL,
    ContactName nvarchar (30) NULL, ContactTitle nvarchar (30) NULL, Address nvarchar (60) NULL,
    City nvarchar (15) NULL, Region nvarchar (15) NULL, PostalCode nvarchar (10) NULL,
    Country nvarchar (15) NULL, Phone nvarchar (24) NULL, Fax nvarchar (24) NULL,
    CONSTRAINT PK_Customers PRIMARY KEY CLUSTERED (CustomerID))
CREATE TABLE Employees (EmployeeID int IDENTITY (1, 1) NOT NULL, LastName nvarchar (20) NOT NULL,
    FirstName nvarchar (10) NOT NULL, Title nvarchar (30) NULL, TitleOfCourtesy nvarchar (25) NULL,
    BirthDate datetime NULL, HireDate datetime NULL, Address nvarchar (60) NULL, City nvarchar (15) NULL,
    Region nvarchar (15) NULL, PostalCode nvarchar (10) NULL, Country nvarchar (15) NULL,
    HomePhone nvarchar (24) NULL, Extension nvarchar (4) NULL, Notes ntext NULL, ReportsTo int NULL,
    PhotoPath nvarchar (255) NULL, CONSTRAINT PK_Employees PRIMARY KEY CLUSTERED (EmployeeID))
CREATE TABLE Products (ProductID int IDENTITY (1, 1) NOT NULL, ProductName nvarchar (40) NOT NULL,
    SupplierID int NULL, CategoryID int NULL, QuantityPerUnit nvarchar (20) NULL, UnitPrice money NULL,
    UnitsInStock smallint NULL, UnitsOnOrder smallint NULL, ReorderLevel smallint NULL,
    Discontinued bit NOT NULL, CONSTRAINT PK_Products PRIMARY KEY CLUSTERED (ProductID))
CREATE TABLE Shippers (ShipperID int IDENTITY (1, 1) NOT NULL, CompanyName nvarchar (40) NOT NULL,
    Phone nvarchar (24) NULL, CONSTRAINT PK_Shippers PRIMARY KEY CLUSTERED (ShipperID))

SET IDENTITY_INSERT Categories ON
INSERT INTO Categories (CategoryID, CategoryName, Description) VALUES
    (1, N'Drinks', N'Teas, juices and sodas'),
    (2, N'Pantry', N'Sauces, spreads and spices'),
    (3, N'Bakery', N'Breads, biscuits and cakes')
SET IDENTITY_INSERT Categories OFF

INSERT INTO Customers (CustomerID, CompanyName, ContactName, ContactTitle, Address, City, Region, PostalCode, Country, Phone, Fax) VALUES
    (N'ARARA', N'Arara Mercearia', N'Paula Reis', N'Owner', N'Rua das Flores 12', N'Recife', N'PE', N'50010-000', N'Brazil', N'(81) 555-0101', NULL),
    (N'BAOBA', N'Baoba Importadora', N'Tiago Nunes', N'Buyer', N'Av. Central 400', N'Curitiba', N'PR', N'80020-100', N'Brazil', N'(41) 555-0144', N'(41) 555-0145'),
    (N'CEDAR', N'Cedar Lane Grocers', N'Maya Quinn', N'Manager', N'8 Cedar Lane', N'Portland', N'OR', N'97201', N'USA', N'(503) 555-0190', NULL),
    (N'DUNES', N'Dunes Deli', N'Omar Haddad', N'Owner', N'3 Harbour Road', N'Brighton', NULL, N'BN1 1AA', N'UK', N'(01273) 555-022', NULL)

SET IDENTITY_INSERT Employees ON
INSERT INTO Employees (EmployeeID, LastName, FirstName, Title, TitleOfCourtesy, BirthDate, HireDate, City, Country, Extension, ReportsTo) VALUES
    (1, N'Harlow', N'Nadia', N'Sales Representative', N'Ms.', '1970-03-14', '1998-06-01', N'Seattle', N'USA', N'101', 2),
    (2, N'Okafor', N'Daniel', N'Sales Manager', N'Mr.', '1965-11-02', '1996-02-15', N'Tacoma', N'USA', N'102', NULL),
    (3, N'Lindqvist', N'Elsa', N'Sales Representative', N'Ms.', '1978-07-21', '2001-09-10', N'London', N'UK', N'103', 2)
SET IDENTITY_INSERT Employees OFF

SET IDENTITY_INSERT Products ON
INSERT INTO Products (ProductID, ProductName, SupplierID, CategoryID, QuantityPerUnit, UnitPrice, UnitsInStock, UnitsOnOrder, ReorderLevel, Discontinued) VALUES
    (1, N'Hibiscus Tea', 1, 1, N'20 bags', 12.50, 40, 0, 10, 0),
    (2, N'Ginger Soda', 1, 1, N'12 cans', 9.75, 15, 20, 10, 1),
    (3, N'Smoked Paprika', 2, 2, N'6 jars', 22.00, 8, 0, 5, 0),
    (4, N'Cashew Butter', 2, 2, N'12 jars', 31.40, 25, 0, 5, 0),
    (5, N'Rye Crackers', 3, 3, N'24 boxes', 14.20, 0, 30, 10, 1),
    (6, N'Almond Cake', 3, 3, N'1 cake', 45.00, 6, 0, 2, 0),
    (7, N'Mango Nectar', 1, 1, N'6 bottles', 18.30, 30, 0, 10, 0),
    (8, N'Black Garlic Paste', 2, 2, N'4 jars', 38.00, 12, 0, 4, 0),
    (9, N'Saffron Threads', 2, 2, N'1 gram', 64.90, 5, 5, 2, 0),
    (10, N'Oat Biscuits', 3, 3, N'10 packs', 11.60, 50, 0, 15, 0),
    (11, N'Cold Brew Coffee', 1, 1, N'12 bottles', 27.80, 20, 10, 5, 0),
    (12, N'Walnut Loaf', 3, 3, N'2 loaves', 16.75, 9, 0, 3, 0)
SET IDENTITY_INSERT Products OFF

SET IDENTITY_INSERT Shippers ON
INSERT INTO Shippers (ShipperID, CompanyName, Phone) VALUES
    (1, N'Swift Parcel', N'(503) 555-0111'),
    (2, N'Harbor Freight Lines', N'(503) 555-0122'),
    (3, N'Blue Kite Couriers', N'(503) 555-0133')
SET IDENTITY_INSERT Shippers OFF
