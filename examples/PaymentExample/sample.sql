-- Sample data for PaymentExample: registration R0001 of patient P0001 with two payment lines
-- and one 90% discount, on top of db/schema.sql. Re-runnable: the rows are deleted first.
USE tcma;
SET NAMES utf8mb4;

DELETE FROM general_setting WHERE genSet_name IN ('pay_rounding', 'tax_default', 'tax_rate', 'tax_name_tc', 'tax_name_sc', 'tax_name_en');
INSERT INTO general_setting (genSet_name, genSet_val) VALUES
  ('pay_rounding', '1'), ('tax_default', '1'), ('tax_rate', '0.05'),
  ('tax_name_tc', '稅'), ('tax_name_sc', '税'), ('tax_name_en', 'Tax');

DELETE FROM patient WHERE pat_id = 'P0001';
INSERT INTO patient (pat_id, pat_chi_name, pat_eng_name) VALUES ('P0001', '陳大文', 'CHAN Tai Man');

DELETE FROM registration WHERE reg_id = 'R0001';
INSERT INTO registration (reg_id, pat_id, consult_id, regStatus_id, reg_pay_order, reg_start_time)
  VALUES ('R0001', 'P0001', 'C0001', 1, 1, NOW());

DELETE FROM payment_item WHERE payGrp_id = 1 AND payItem_id IN (1, 2);
INSERT INTO payment_item (payGrp_id, payItem_id, payItem_name_tc, payItem_name_sc, payItem_name_en, payItem_order,
                          payItem_type_tc, payItem_type_sc, payItem_type_en, payItem_cost) VALUES
  (1, 1, '診金', '诊金', 'Consultation', 1, '診金', '诊金', 'Consultation', 150),
  (1, 2, '藥費', '药费', 'Herbs', 2, '藥費', '药费', 'Herbs', 80);

DELETE FROM payment_detail WHERE pay_id = '1001' OR reg_id = 'R0001';
INSERT INTO payment_detail (pay_id, payDtl_id, pat_id, reg_id, payDtl_order, payDtl_type, payDtl_class, payGrp_id, payItem_id,
                            payDtl_name_tc, payDtl_name_sc, payDtl_name_en, payDtl_prepaid, payDtl_amt, payDtl_combined,
                            payDtl_discounted_amt, payDtl_prepaid_amt, payDtl_formula, payDtl_val, payDtl_subtotal,
                            payDtl_original_amt, payDtl_staff_tc, payDtl_staff_sc, payDtl_staff_en) VALUES
  ('1001', 1, 'P0001', 'R0001', 1, '診金', 'PAYMENT', 1, 1, '診金', '诊金', 'Consultation', 0, 150, '100.0%', 150, 0, '*', 1, 150, 150, '李醫師', '李医师', 'Dr Lee'),
  ('1001', 2, 'P0001', 'R0001', 2, '藥費', 'PAYMENT', 1, 2, '藥費', '药费', 'Herbs', 0, 80, '100.0%', 80, 0, '*', 1, 80, 80, '李醫師', '李医师', 'Dr Lee'),
  ('1001', 3, 'P0001', 'R0001', 3, '九折', 'DISCOUNT', 1, 1, '九折', '九折', '10% off', 0, 0, '90.0%', 0, 0, '*', 0.9, -23, 0, '李醫師', '李医师', 'Dr Lee');
