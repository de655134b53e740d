-- Tables of the care desk that the triage assessment page reads and writes.
-- The start command loads this file when the tables are missing.
CREATE TABLE patient_master (
    ptc_ptno varchar(20) PRIMARY KEY,
    ptc_ptname varchar(100)
);

CREATE TABLE doctor_master (
    doc_code varchar(20) PRIMARY KEY,
    doc_name varchar(100),
    dt_code varchar(20)
);

-- The triage categories; triagedefault is the code (I, O, W, D or E) that a category stands for.
CREATE TABLE triage_master (
    tm_slno serial PRIMARY KEY,
    triagename varchar(50) NOT NULL,
    triagedefault varchar(1) NOT NULL,
    color varchar(20),
    fontcolor varchar(20)
);

CREATE TABLE caredesk_settings (
    ho_code varchar(20) PRIMARY KEY,
    block_assessment_edit boolean NOT NULL DEFAULT false
);

CREATE TABLE doctor_settings (
    doc_code varchar(20) PRIMARY KEY,
    load_history varchar(1) NOT NULL DEFAULT 'N'
);

-- Nurse notes of a visit; na_type says which kind (ERASSESSMENT for the ER care desk note).
CREATE TABLE nurse_notes (
    na_slno serial PRIMARY KEY,
    na_code serial,
    na_type varchar(30) NOT NULL,
    pt_no varchar(20) NOT NULL,
    vs_slno varchar(20) NOT NULL,
    visit_date date,
    visit_status varchar(20),
    doc_code varchar(20),
    ho_code varchar(20),
    us_code varchar(20),
    ent_date timestamp NOT NULL,
    edit_date timestamp,
    triage varchar(1),
    triage_date timestamp
);
