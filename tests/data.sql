-- The page tests' own rows, on top of src/App_Data/schema.sql (host/test.sh loads both).
INSERT INTO patient (pt_no, ptc_ptname, ptc_sex, ptn_yearage, ptn_monthage, ptn_dayage, ptc_loadd1, ptc_loadd2, ptc_loadd3, ptc_loadd4, ptc_mobile) VALUES
    ('P1', 'Asha Menon', 'F', 42, 3, 10, '12 Lake Road', 'Kadavanthra', 'Kochi', 'Kerala', '9847000001'),
    ('P2', 'Ravi Kumar', 'M', 60, 0, 0, '1 Hill Street', '', 'Kochi', 'Kerala', ''),
    ('P3', 'Mary John', 'F', 30, 0, 0, '', '', '', '', ''),
    ('P4', 'Joseph Paul', 'M', 55, 1, 2, '', '', '', '', '');
INSERT INTO ip_admission (ip_no, pt_no, ho_code, rmc_alias, bdc_no, ipd_date, dmc_slno) VALUES
    ('IP1', 'P1', '01', '204', 'B2', '2025-04-01 09:30:00', NULL),
    ('IP2', 'P2', '01', '101', 'B1', '2025-03-01 09:00:00', 'D1'),
    ('IP4', 'P4', '01', '305', 'B7', '2025-05-01 08:00:00', NULL);
INSERT INTO bank VALUES ('SBI', 'State Bank');
INSERT INTO swipe_machine VALUES ('SW1', 'Front desk POS', 'SBI');
INSERT INTO bank_payment VALUES ('NEFT', 'NEFT');
INSERT INTO user_menu VALUES ('01', 'U01', 'IP', 'ALLOW_ADVANCE_AMOUNT');
INSERT INTO ip_minadvance VALUES ('01', 500);
INSERT INTO ip_advance (arc_slno, ar_no, ard_date, arc_finyear, ho_code, cn_code, us_code, pt_no, ip_no, arn_cash, arn_amount, arc_description, arc_cancel) VALUES
    ('T-DIS', 901, '2025-03-05 10:00:00', '2425', '01', '9', 'U09', 'P2', 'IP2', 100, 100, 'On a discharged admission', ''),
    ('T-CAN', 902, '2025-04-01 10:00:00', '2526', '01', '9', 'U09', 'P1', 'IP1', 100, 100, 'Cancelled', 'C'),
    ('T-CLS', 903, '2025-04-02 10:00:00', '2526', '01', '9', 'U01', 'P1', 'IP1', 100, 100, 'Cash closed', ''),
    ('T-REF', 904, '2025-04-03 10:00:00', '2526', '01', '9', 'U09', 'P1', 'IP1', 100, 100, 'Refunded', ''),
    ('T-EDT', 905, '2025-04-04 10:00:00', '2526', '01', '9', 'U09', 'P1', 'IP1', 100, 100, 'To edit', ''),
    ('T-DEL', 906, '2025-04-05 10:00:00', '2526', '01', '9', 'U09', 'P1', 'IP1', 100, 100, 'To cancel', ''),
    ('T-H1', 907, '2025-05-02 10:00:00', '2526', '01', '9', 'U09', 'P4', 'IP4', 300, 300, 'History', ''),
    ('T-H2', 908, '2025-05-03 10:00:00', '2526', '01', '9', 'U09', 'P4', 'IP4', 200, 200, 'History', ''),
    ('T-H3', 909, '2025-05-04 10:00:00', '2526', '01', '9', 'U09', 'P4', 'IP4', 1000, 1000, 'History, cancelled', 'C');
INSERT INTO cash_close (us_code, cn_code, ccd_date) VALUES ('U01', '1', '2025-04-02 18:00:00');
INSERT INTO ip_refund VALUES ('R1', 'R1', '2025-04-03 12:00:00', 'T-REF', 50), ('R2', 'R2', '2025-05-05 10:00:00', 'T-H1', 50);
