-- The few products that the example adds, loaded after src/sql/schema.sql and src/sql/settings.sql:
--   mysql pos < examples/OrderExample/products.sql
-- A product group sold by shop 1, one department in it, two drinks (VAT included, service charge, kitchen
-- printer 1) and their main price in sale mode 1.
INSERT INTO ProductGroup(ProductGroupID, ProductLevelID, ProductGroupCode, ProductGroupName) VALUES (1, 1, 'G1', 'Drinks');
INSERT INTO ProductDept(ProductDeptID, ProductGroupID, ProductDeptCode, ProductDeptName) VALUES (1, 1, 'D1', 'Hot drinks');
INSERT INTO Products(ProductID, ProductCode, ProductBarCode, ProductName, ProductDeptID, ProductTypeID, ProductSet, VATType, HasServiceCharge, PrinterID, DiscountAllow, SaleMode1) VALUES
    (1, 'C001', '8850001', 'Coffee', 1, 2, 0, 1, 1, '1', 1, 1),
    (2, 'T002', '8850002', 'Tea', 1, 2, 0, 1, 1, '1', 1, 1);
INSERT INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES
    (1, 1, 50, '2000-01-01', '2099-12-31', 1),
    (2, 1, 35.5, '2000-01-01', '2099-12-31', 1);
