-- Schema of the indent print and its sample: store 2's indent IA/1 of 2015-07-21.
DROP TABLE IF EXISTS StoreOption, IndentDetail, Indent, Product, Warehouse, Store;

CREATE TABLE Store (
    StoreCode integer PRIMARY KEY,
    StoreName varchar(100) NOT NULL,
    StoreBrandName varchar(100) DEFAULT '',
    StoreAbbrevation varchar(10) NOT NULL DEFAULT '',
    Address1 varchar(100) DEFAULT '',
    Address2 varchar(100) DEFAULT '',
    Address3 varchar(100) DEFAULT '',
    CityName varchar(50) DEFAULT '',
    Pincode varchar(10) DEFAULT ''
);

CREATE TABLE StoreOption (
    StoreCode integer NOT NULL,
    ParamKey varchar(50) NOT NULL,
    ParamValue varchar(100) NOT NULL,
    PRIMARY KEY (StoreCode, ParamKey)
);

CREATE TABLE Warehouse (
    WarehouseCode integer PRIMARY KEY,
    WarehouseName varchar(100) NOT NULL
);

CREATE TABLE Product (
    ProductCode integer PRIMARY KEY,
    ProductName varchar(100) NOT NULL,
    AlternateProductCodes varchar(50) NOT NULL DEFAULT '',
    EANCode varchar(20) NOT NULL DEFAULT '',
    Unit varchar(10) NOT NULL,
    VAT numeric(5,2) NOT NULL,
    MRP numeric(10,2) NOT NULL
);

CREATE TABLE Indent (
    StoreCode integer NOT NULL REFERENCES Store,
    IndentSeries varchar(5) NOT NULL,
    IndentNo integer NOT NULL,
    IndentDate date NOT NULL,
    WarehouseCode integer REFERENCES Warehouse,
    Remarks varchar(200) NOT NULL DEFAULT '',
    PRIMARY KEY (StoreCode, IndentSeries, IndentNo, IndentDate)
);

CREATE TABLE IndentDetail (
    StoreCode integer NOT NULL,
    IndentSeries varchar(5) NOT NULL,
    IndentNo integer NOT NULL,
    IndentDate date NOT NULL,
    Sno integer NOT NULL,
    ProductCode integer NOT NULL REFERENCES Product,
    StockInHand numeric(10,2) NOT NULL,
    IndentQuantity numeric(10,2) NOT NULL,
    Sent numeric(10,2) NOT NULL DEFAULT 0,
    Remarks varchar(100) NOT NULL DEFAULT '',
    PRIMARY KEY (StoreCode, IndentSeries, IndentNo, IndentDate, Sno),
    FOREIGN KEY (StoreCode, IndentSeries, IndentNo, IndentDate) REFERENCES Indent
);

INSERT INTO Store VALUES (2, 'Anna Nagar', 'Fennoren Fresh', 'ANN', '12 Second Avenue', 'Anna Nagar', '', 'Chennai', '600040');
INSERT INTO Warehouse VALUES (1, 'Central Warehouse');
INSERT INTO Product VALUES
    (101, 'Basmati Rice 5kg', 'R5', '8901234567890', 'BAG', 5, 650),
    (102, 'Sunflower Oil 1L', 'O1', '8901234567891', 'BTL', 5, 180),
    (103, 'Toor Dal 1kg', 'D1', '8901234567892', 'PKT', 0, 140);
INSERT INTO Indent VALUES (2, 'IA', 1, '2015-07-21', 1, 'Urgent before weekend');
INSERT INTO IndentDetail VALUES
    (2, 'IA', 1, '2015-07-21', 1, 101, 4, 10, 6, ''),
    (2, 'IA', 1, '2015-07-21', 2, 102, 12, 24, 24, 'Sent'),
    (2, 'IA', 1, '2015-07-21', 3, 103, 0, 15, 0, 'Pending');
