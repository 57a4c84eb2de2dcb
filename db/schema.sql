-- Schema of database tcma, the tables that DLL_Payment reads and writes (MariaDB / MySQL).
CREATE DATABASE IF NOT EXISTS tcma CHARACTER SET utf8mb4 COLLATE utf8mb4_unicode_ci;
USE tcma;

CREATE TABLE general_setting (
  genSet_name VARCHAR(50) PRIMARY KEY,
  genSet_val VARCHAR(255)
);

CREATE TABLE location (
  location_id VARCHAR(20) PRIMARY KEY,
  location_name VARCHAR(100)
);

-- At MySQL sites the names hold TO_BASE64(AES_ENCRYPT(name, key)).
CREATE TABLE patient (
  pat_id VARCHAR(20) PRIMARY KEY,
  pat_chi_name VARCHAR(255),
  pat_eng_name VARCHAR(255)
);

CREATE TABLE registration_status (
  regStatus_id INT PRIMARY KEY,
  regStatus_name VARCHAR(50),
  regStatus_order INT
);

CREATE TABLE registration (
  reg_id VARCHAR(20) PRIMARY KEY,
  pat_id VARCHAR(20),
  consult_id VARCHAR(20),
  reg_cmp_name VARCHAR(100),
  location_id VARCHAR(20),
  regStatus_id INT,
  reg_pay_order INT,
  reg_start_time DATETIME,
  reg_prepaid INT NOT NULL DEFAULT 0,
  update_by VARCHAR(50),
  update_dt DATETIME
);

-- The statuses a registration had before the payment screen changed it, oldest first.
CREATE TABLE reg_status_history (
  regStatusHist_id INT AUTO_INCREMENT PRIMARY KEY,
  reg_id VARCHAR(20),
  regStatus_id INT,
  create_dt DATETIME DEFAULT CURRENT_TIMESTAMP
);

CREATE TABLE herb (
  herb_id VARCHAR(20) PRIMARY KEY,
  herb_type INT,
  herb_ratio DOUBLE,
  herb_pres_unit_tc VARCHAR(20),
  herb_pres_unit_sc VARCHAR(20),
  herb_pres_unit_en VARCHAR(20),
  herb_cost DOUBLE,
  herb_disp_cost DOUBLE,
  herb_weight DOUBLE,
  herb_tax_excluded INT NOT NULL DEFAULT 0
);

CREATE TABLE payment_group (
  payGrp_id INT PRIMARY KEY,
  payGrp_name_tc VARCHAR(100),
  payGrp_name_sc VARCHAR(100),
  payGrp_name_en VARCHAR(100)
);

CREATE TABLE payment_item (
  payGrp_id INT,
  payItem_id INT,
  payItem_name_tc VARCHAR(100),
  payItem_name_sc VARCHAR(100),
  payItem_name_en VARCHAR(100),
  payItem_eng_name VARCHAR(100),
  payItem_default INT NOT NULL DEFAULT 0,
  payItem_display INT NOT NULL DEFAULT 1,
  payItem_order INT,
  payItem_type_tc VARCHAR(50),
  payItem_type_sc VARCHAR(50),
  payItem_type_en VARCHAR(50),
  payItem_herb_cost_setting_tc VARCHAR(50),
  payItem_herb_cost_setting_sc VARCHAR(50),
  payItem_herb_cost_setting_en VARCHAR(50),
  payItem_herb_day INT,
  payItem_cost DECIMAL(12,2),
  pack_expiry_dt DATETIME,
  payItem_prepaid_amt DECIMAL(12,2),
  payItem_default_prepaid INT NOT NULL DEFAULT 0,
  PRIMARY KEY (payGrp_id, payItem_id)
);

CREATE TABLE payment_discount (
  payGrp_id INT,
  payDisct_id INT,
  payDisct_name_tc VARCHAR(100),
  payDisct_name_sc VARCHAR(100),
  payDisct_name_en VARCHAR(100),
  payDisct_formula VARCHAR(5),
  payDisct_val DOUBLE,
  payDisct_display INT NOT NULL DEFAULT 1,
  PRIMARY KEY (payGrp_id, payDisct_id)
);

CREATE TABLE payment_method (
  payMethod_id INT PRIMARY KEY,
  payMethod_name_tc VARCHAR(50),
  payMethod_name_sc VARCHAR(50),
  payMethod_name_en VARCHAR(50)
);

-- The items of a package; pack_id is the payment item of the package.
CREATE TABLE package_detail (
  pack_id INT,
  packDtl_id INT,
  packDtl_order INT,
  packDtl_name_tc VARCHAR(100),
  packDtl_name_sc VARCHAR(100),
  packDtl_name_en VARCHAR(100),
  packDtl_total_amt INT,
  PRIMARY KEY (pack_id, packDtl_id)
);

-- A package item a patient bought; patpack_used is the number of uses left.
CREATE TABLE patient_package (
  patpack_id VARCHAR(50) PRIMARY KEY,
  pat_id VARCHAR(20),
  pay_id VARCHAR(20),
  reg_id VARCHAR(20),
  payGrp_id INT,
  patpack_pack_name_tc VARCHAR(100),
  patpack_pack_name_sc VARCHAR(100),
  patpack_pack_name_en VARCHAR(100),
  patpack_packDtl_name_tc VARCHAR(100),
  patpack_packDtl_name_sc VARCHAR(100),
  patpack_packDtl_name_en VARCHAR(100),
  patpack_packDtl_amt DECIMAL(12,2),
  patpack_used INT,
  patpack_total INT,
  patpack_expiry_dt DATETIME,
  create_by VARCHAR(50),
  create_dt DATETIME,
  update_by VARCHAR(50),
  update_dt DATETIME
);

-- One row of a payment's list view each (pay_row), with the payment's totals on every row.
CREATE TABLE payment (
  pay_id VARCHAR(20),
  pay_row INT,
  pat_id VARCHAR(20),
  reg_id VARCHAR(20),
  staff_id VARCHAR(20),
  pay_staff_tc VARCHAR(50),
  pay_staff_sc VARCHAR(50),
  pay_staff_en VARCHAR(50),
  cmp_code VARCHAR(20),
  payGrp_name_tc VARCHAR(100),
  payGrp_name_sc VARCHAR(100),
  payGrp_name_en VARCHAR(100),
  pay_full INT NOT NULL DEFAULT 0,
  pay_status INT NOT NULL DEFAULT 0,
  pay_total_amt DECIMAL(12,2),
  pay_disct_amt DECIMAL(12,2),
  pay_proc_amt DECIMAL(12,2),
  pay_refund_amt DECIMAL(12,2),
  pay_excluded_tax DECIMAL(12,2),
  pay_clean INT NOT NULL DEFAULT 0,
  payMethod_id INT,
  pay_in_payment INT NOT NULL DEFAULT 0,
  pay_amt DECIMAL(12,2),
  pay_tax_rate DECIMAL(6,2),
  pay_tax_name_tc VARCHAR(50),
  pay_tax_name_sc VARCHAR(50),
  pay_tax_name_en VARCHAR(50),
  pay_tax_amt DECIMAL(12,2),
  pay_void INT NOT NULL DEFAULT 0,
  pay_void_staff_tc VARCHAR(50),
  pay_void_staff_sc VARCHAR(50),
  pay_void_staff_en VARCHAR(50),
  pay_void_reason VARCHAR(255),
  pay_void_dt DATETIME,
  create_by VARCHAR(50),
  create_dt DATETIME,
  update_by VARCHAR(50),
  update_dt DATETIME,
  PRIMARY KEY (pay_id, pay_row)
);

-- Payment lines and discount lines (payDtl_class 'DISCOUNT') of a payment.
CREATE TABLE payment_detail (
  pay_id VARCHAR(20),
  payDtl_id INT,
  pat_id VARCHAR(20),
  reg_id VARCHAR(20),
  cmp_code VARCHAR(20),
  payDtl_order INT,
  payDtl_type VARCHAR(50),
  payDtl_class VARCHAR(20),
  payGrp_id INT,
  payItem_id INT,
  payDtl_name_tc VARCHAR(100),
  payDtl_name_sc VARCHAR(100),
  payDtl_name_en VARCHAR(100),
  payDtl_prepaid INT NOT NULL DEFAULT 0,
  payDtl_amt DECIMAL(12,2),
  payDtl_combined VARCHAR(20),
  payDtl_discounted_amt DECIMAL(12,2),
  payDtl_prepaid_amt DECIMAL(12,2),
  payDtl_formula VARCHAR(5),
  payDtl_val DOUBLE,
  payDtl_subtotal DECIMAL(12,2),
  payDtl_original_amt DECIMAL(12,2),
  payDtl_staff_tc VARCHAR(50),
  payDtl_staff_sc VARCHAR(50),
  payDtl_staff_en VARCHAR(50),
  patPack_id VARCHAR(50),
  create_by VARCHAR(50),
  create_dt DATETIME,
  update_by VARCHAR(50),
  PRIMARY KEY (pay_id, payDtl_id)
);

CREATE TABLE voucher_item (
  voucherItem_id INT PRIMARY KEY,
  voucherItem_order INT,
  voucherItem_name_tc VARCHAR(100),
  voucherItem_name_sc VARCHAR(100),
  voucherItem_name_en VARCHAR(100),
  voucherItem_val DECIMAL(12,2),
  voucherItem_status INT NOT NULL DEFAULT 1,
  location_id VARCHAR(20),
  create_by VARCHAR(50),
  create_dt DATETIME,
  update_by VARCHAR(50),
  update_dt DATETIME
);

-- Vouchers used on a registration's payment.
CREATE TABLE voucher (
  voucher_id INT AUTO_INCREMENT PRIMARY KEY,
  reg_id VARCHAR(20),
  pay_id VARCHAR(20),
  pat_id VARCHAR(20),
  voucherItem_id INT,
  voucher_amt DECIMAL(12,2),
  voucher_void INT NOT NULL DEFAULT 0,
  create_by VARCHAR(50),
  create_dt DATETIME
);

CREATE TABLE package_history (
  packHist_id INT AUTO_INCREMENT PRIMARY KEY,
  packHist_pat_id VARCHAR(20),
  packHist_reg_id VARCHAR(20),
  packHist_pay_id VARCHAR(20),
  packHist_pack_id VARCHAR(50),
  packHist_packDtl_id VARCHAR(50),
  packHist_pack_name_tc VARCHAR(100),
  packHist_pack_name_sc VARCHAR(100),
  packHist_pack_name_en VARCHAR(100),
  packHist_packDtl_name_tc VARCHAR(100),
  packHist_packDtl_name_sc VARCHAR(100),
  packHist_packDtl_name_en VARCHAR(100),
  packHist_used INT,
  packHist_used_pay_id VARCHAR(20),
  location_id VARCHAR(20),
  create_by VARCHAR(50),
  create_dt DATETIME,
  update_by VARCHAR(50),
  update_dt DATETIME
);

-- The herb fee methods that UpdateHerbAmt matches by name; 味數 and 用量 are read as items 6 and 7.
CREATE TABLE herb_cost_item (
  herbCostItem_id INT PRIMARY KEY,
  herbCostItem_name_tc VARCHAR(50),
  herbCostItem_name_sc VARCHAR(50),
  herbCostItem_name_en VARCHAR(50)
);
INSERT INTO herb_cost_item VALUES
  (1, '天數', '天数', 'Days'),
  (2, '配藥價', '配药价', 'Dispensing Price'),
  (3, '淨重', '净重', 'Net Weight'),
  (4, '成本價', '成本价', 'Cost Price'),
  (6, '味數', '味数', 'No. of Items'),
  (7, '用量', '用量', 'Quantity');

-- Herb fee settings of a location: herbCostSet_type 1 granule, 0 raw.
CREATE TABLE herb_cost_setting (
  herbCostSet_id INT AUTO_INCREMENT PRIMARY KEY,
  location_id VARCHAR(20),
  payGrp_id INT,
  herbCostItem_id INT,
  herbCostSet_type INT,
  herbCostSet_set VARCHAR(50),
  herbCostSet_val DOUBLE
);
