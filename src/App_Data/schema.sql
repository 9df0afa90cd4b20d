CREATE TABLE hospital (
    ho_code TEXT PRIMARY KEY,
    hoc_name TEXT NOT NULL,
    hon_decimal INTEGER NOT NULL,
    hon_fmonth INTEGER NOT NULL,
    hon_panlimit NUMERIC NOT NULL DEFAULT 0,
    hoc_currency TEXT NOT NULL DEFAULT 'N',
    hoc_cardexpdt TEXT NOT NULL DEFAULT 'N',
    hoc_cashcloseuser TEXT NOT NULL DEFAULT 'Y',
    hoc_photopath TEXT NOT NULL DEFAULT '..'
);

CREATE TABLE patient (
    pt_no TEXT PRIMARY KEY,
    ptc_ptname TEXT NOT NULL,
    ptc_sex TEXT,
    ptn_yearage INTEGER,
    ptn_monthage INTEGER,
    ptn_dayage INTEGER,
    ptc_loadd1 TEXT,
    ptc_loadd2 TEXT,
    ptc_loadd3 TEXT,
    ptc_loadd4 TEXT,
    ptc_mobile TEXT,
    ptc_photo TEXT
);

CREATE TABLE ip_admission (
    ip_no TEXT PRIMARY KEY,
    pt_no TEXT NOT NULL REFERENCES patient,
    ho_code TEXT NOT NULL REFERENCES hospital,
    rmc_alias TEXT,
    bdc_no TEXT,
    ipd_date DATETIME NOT NULL,
    dmc_slno TEXT,
    dmd_date DATETIME
);

CREATE TABLE bank (
    bkc_code TEXT PRIMARY KEY,
    bkc_desc TEXT NOT NULL
);

CREATE TABLE swipe_machine (
    sw_code TEXT PRIMARY KEY,
    swc_desc TEXT NOT NULL,
    bkc_code TEXT NOT NULL REFERENCES bank
);

CREATE TABLE bank_payment (
    bp_code TEXT PRIMARY KEY,
    bpc_paytypes TEXT NOT NULL
);

CREATE TABLE currency (
    cr_code TEXT PRIMARY KEY,
    cr_name TEXT NOT NULL,
    cr_notation TEXT NOT NULL,
    cr_rate NUMERIC NOT NULL
);

CREATE TABLE ip_advance (
    arc_slno TEXT PRIMARY KEY,
    ar_no INTEGER NOT NULL,
    ard_date DATETIME NOT NULL,
    arc_finyear TEXT,
    ho_code TEXT NOT NULL,
    cn_code TEXT NOT NULL,
    us_code TEXT NOT NULL,
    pt_no TEXT NOT NULL,
    ip_no TEXT NOT NULL REFERENCES ip_admission,
    arn_cash NUMERIC NOT NULL DEFAULT 0,
    arn_cheque NUMERIC NOT NULL DEFAULT 0,
    arc_chequno TEXT,
    arc_cheqdate DATETIME,
    arc_bank TEXT,
    arc_ref TEXT,
    arn_card NUMERIC NOT NULL DEFAULT 0,
    arc_cardno TEXT,
    arc_cardname TEXT,
    ard_expdate DATETIME,
    arc_cardappcode TEXT,
    arc_ccauthcode TEXT,
    sw_code TEXT,
    arc_hosbkccode TEXT,
    bp_code TEXT,
    arn_neft NUMERIC,
    arc_neftrefno TEXT,
    ard_neftdate DATETIME,
    arn_amount NUMERIC NOT NULL,
    arc_description TEXT,
    arc_crcode TEXT,
    arn_exrate NUMERIC,
    arc_disbillonly TEXT,
    arc_pan TEXT,
    arc_cancel TEXT NOT NULL DEFAULT ''
);

CREATE TABLE ip_refund (
    rf_slno TEXT PRIMARY KEY,
    rf_no TEXT NOT NULL,
    rfd_date DATETIME NOT NULL,
    arc_slno TEXT NOT NULL REFERENCES ip_advance,
    rfn_amount NUMERIC NOT NULL
);

CREATE TABLE cash_close (
    cc_slno INTEGER PRIMARY KEY,
    us_code TEXT NOT NULL,
    cn_code TEXT NOT NULL,
    ccd_date DATETIME NOT NULL
);

CREATE TABLE app_log (
    apc_module TEXT,
    apc_type TEXT,
    apc_docno TEXT,
    apd_docdate DATETIME,
    apc_action TEXT,
    apc_before TEXT,
    apc_after TEXT,
    apc_reason TEXT,
    pt_no TEXT,
    us_code TEXT,
    created_us_code TEXT,
    apc_mhcode TEXT,
    apc_machine TEXT,
    apc_osuser TEXT,
    apc_modulefrom TEXT,
    apd_logdate DATETIME NOT NULL
);

CREATE TABLE user_menu (
    ho_code TEXT NOT NULL,
    us_code TEXT NOT NULL,
    module TEXT NOT NULL,
    cmenu_uniqueid TEXT NOT NULL,
    PRIMARY KEY (ho_code, us_code, module, cmenu_uniqueid)
);

CREATE TABLE ip_minadvance (
    ho_code TEXT PRIMARY KEY REFERENCES hospital,
    man_amount NUMERIC NOT NULL
);

INSERT INTO hospital (ho_code, hoc_name, hon_decimal, hon_fmonth, hon_panlimit, hoc_currency, hoc_cardexpdt, hoc_cashcloseuser)
VALUES ('01', 'Hospital', 2, 4, 200000, 'N', 'N', 'Y');
