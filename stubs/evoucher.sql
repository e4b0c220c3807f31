-- The e-vouchers that the e-voucher server knows, kept for the stand-in stubs/POSEVoucherModule.vb (the
-- server is not to be had). Load it after src/sql/schema.sql:
--   mysql DB < stubs/evoucher.sql
-- A row is an e-voucher by its number (serial), with the reference number kept with a sale, the coupon
-- or voucher header of its promotion and what it is for (EVoucher_Data.EVoucherTypeFor: 1 a discount
-- for the customer).
CREATE TABLE EVoucher_ServerVoucher (
  VoucherSerialNumber VARCHAR(255) NOT NULL,
  VoucherNo VARCHAR(255) NOT NULL DEFAULT '',
  PromoCode VARCHAR(255) NOT NULL DEFAULT '',
  EVoucherType INT NOT NULL DEFAULT 0,
  PRIMARY KEY (VoucherSerialNumber)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
