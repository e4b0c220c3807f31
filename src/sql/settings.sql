-- Settings rows of one shop, two computers and one staff, loaded after schema.sql:
--   mysql DB < src/sql/schema.sql; mysql DB < src/sql/settings.sql
-- Settings only: no products, members or orders.

-- The shop (product level 1) and the product groups it sells are set per shop.
INSERT INTO ProductLevel(ProductLevelID, ProductLevelCode, ProductLevelName, Deleted) VALUES (1, 'S01', 'Main Shop', 0);

-- Shop properties (FrontUtil.clsUtilData.POSShopProperty): no checker or kitchen display system, no buffet,
-- VAT 7 % included in prices, no service charge, amounts rounded normally (RoundType 1) to 2 digits.
-- IPServerHQ is the head-office address: this machine (the head office is not reachable here).
INSERT INTO ShopProperty(ShopID, ProductLevelName, IPServerHQ, AllowEditPrintedOrder, CalculateServiceChargeWhenFreeBill, DisplayReceiptVATableType,
    FastFoodAddCustomerDetailForNewTransaction, FastFoodVoidOrder, HasBuffetFeature, HasCheckerSystem, IsServiceChargeIncludeVAT,
    LockEditOrderAfterPrintBillDetail, NotPrintOrderWhenCreateOrderProcess, OrderSpaStaffByQueue, RequiredNoteForVoidOrder, SearchMemberOnline,
    VoidBillProduceProductOption, VATPercent, ServiceChargePercent, ServiceChargeType, NoDecimalDigitForCalculateVAT, NoDigitForRoundingDecimal,
    ProductPriceRoundType, EachDiscountRoundType, DiscountRoundType, ServiceChargeRoundType, VATRoundType, TotalTransactionRoundType)
VALUES (1, 'Main Shop', '127.0.0.1', 1, 0, 0,
    0, 0, 0, 0, 0,
    0, 0, 0, 0, 0,
    0, 7, 0, 0, 4, 2,
    1, 1, 1, 1, 1, 1);

-- Computers of shop 1 (FrontUtil.clsUtilData.POSComputerProperty): computer 1 does no kitchen printing; computer 2
-- prints to the kitchen (PrintToKitchen 1): its new lines wait at status 2 until they are submitted and printed.
INSERT INTO ComputerProperty(ComputerID, ShopID, ComputerName, PrintToKitchen, PrintVoidOrderOption, RecordInOrderBook) VALUES
    (1, 1, 'POS 1', 0, 0, 0),
    (2, 1, 'POS 2', 1, 0, 0);
INSERT INTO ComputerAccess(ComputerID, ProductLevelID) VALUES (1, 1), (2, 1);

-- System-wide property.
INSERT INTO Property(PropertyID, KitchenPrinterInSystem) VALUES (1, 0);

-- Program properties (FrontUtil.clsUtilData.POSProgramPropertyList) that the order module reads by number,
-- all at their default: off.
INSERT INTO ProgramProperty(ProgramPropertyID, PropertyName, PropertyValue, PropertyTextValue) VALUES
    (22, 'Program property 22', 0, ''),
    (28, 'Program property 28', 0, ''),
    (34, 'Program property 34', 0, ''),
    (44, 'Program property 44', 0, ''),
    (54, 'Search products by coupon/voucher promotion code', 0, ''),
    (59, 'Program property 59', 0, ''),
    (79, 'Program property 79', 0, ''),
    (82, 'Bill detail reference number', 0, ''),
    (112, 'Program property 112', 0, ''),
    (153, 'Times a member may use promotions in one day (0: no limit)', 0, ''),
    (1098, 'Program property 1098', 0, '');

-- Sale modes: 1 eat in (no prefix), 2 take away and 3 delivery (their prefix goes before the product name).
INSERT INTO SaleMode(SaleModeID, SaleModeName, HasServiceCharge, PositionPrefix, PrefixText, PrefixTextPrinting, Deleted) VALUES
    (1, 'Eat In', 1, 0, '', '', 0),
    (2, 'Take Away', 0, 0, 'TA ', 'TA ', 0),
    (3, 'Delivery', 0, 0, 'DL ', 'DL ', 0);
-- Sale modes of shop 1 (FrontUtil.clsUtilData.POSShopSaleModeProperty and POSKDSSaleModeProperty).
INSERT INTO ShopSaleMode(ShopID, SaleMode, HasServiceCharge, InsertKDSWhenAddOrder) VALUES (1, 1, 1, 0), (1, 2, 0, 0), (1, 3, 0, 0);

-- Languages: product names of language n are in Products.ProductNamen (0 is Products.ProductName).
INSERT INTO Language(LangID, LangName, IsDefault) VALUES (0, 'Thai', 1), (1, 'English', 0);

-- Product types and the rounding of their line totals to whole baht (RoundType 0: not rounded, totals keep 2 digits).
INSERT INTO ProductType(ProductTypeID, ProductTypeName, ProductTotalPriceRoundingType) VALUES (0, 'Other', 0), (1, 'Food', 0), (2, 'Beverage', 0);

-- One staff (code 001, password 1234) whose role holds the permissions that the order module asks for.
INSERT INTO StaffRole(StaffRoleID, StaffRoleName) VALUES (1, 'Manager');
INSERT INTO StaffPermission(StaffRoleID, PermissionName) VALUES
    (1, 'Void_Order_Item'), (1, 'SkipCalculateMemberDiscount'), (1, 'SkipCalculateServiceCharge'), (1, 'SkipCalculateExcludeVAT'), (1, 'ManualKeyMember');
INSERT INTO StaffPermission(StaffRoleID, PermissionName) VALUES (1, 'RedirectToOtherPrinter');
INSERT INTO StaffPermission(StaffRoleID, PermissionName) VALUES (1, 'POS_AllowOtherDiscount'), (1, 'Member_Info');
INSERT INTO Staffs(StaffID, StaffCode, StaffPassword, StaffFirstName, StaffLastName, StaffRoleID, Activated, Deleted) VALUES (1, '001', '1234', 'Admin', 'Staff', 1, 1, 0);
