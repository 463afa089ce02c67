-- The tables that the appointment list reads and writes (PostgreSQL).
CREATE TABLE multihospital (
    mh_code varchar(10) PRIMARY KEY,
    mhc_name varchar(100) NOT NULL,
    mhc_gst char(1) NOT NULL DEFAULT 'N'
);

-- One row: the OP settings. opc_tokenortime is Y (token), T (time with serial numbers) or N (time).
CREATE TABLE opsettings (
    opc_tokenortime char(1) NOT NULL DEFAULT 'Y',
    opc_mrdyearlyserno_req char(1) NOT NULL DEFAULT 'N',
    opc_resetmrdyearlyserno char(1) NOT NULL DEFAULT 'N',
    opc_admisschk char(1) NOT NULL DEFAULT 'N',
    opc_defaultpatienttype varchar(10) NOT NULL DEFAULT 'GEN'
);

-- The last yearly MRD serial issued in each year.
CREATE TABLE mrdserial (
    ms_year int PRIMARY KEY,
    ms_lastno int NOT NULL
);

CREATE TABLE consultsession (
    cs_code varchar(10) PRIMARY KEY,
    csc_desc varchar(50) NOT NULL
);

-- doc_feeacslno is the account serial that a consultation fee is booked to.
CREATE TABLE doctor (
    do_code varchar(10) PRIMARY KEY,
    doc_name varchar(100) NOT NULL,
    doc_consultfee numeric(10,2) NOT NULL DEFAULT 0,
    doc_consulttax numeric(10,2) NOT NULL DEFAULT 0,
    doc_feeacslno int NOT NULL
);

CREATE TABLE patient (
    pt_no varchar(20) PRIMARY KEY,
    ptc_name varchar(100) NOT NULL,
    ptc_add1 varchar(200),
    ptc_mark char(1) NOT NULL DEFAULT 'N',
    ptc_mrdserno varchar(20)
);

CREATE TABLE deathregister (
    dr_ptno varchar(20) NOT NULL REFERENCES patient,
    dr_date date NOT NULL
);

-- A patient is admitted while an admission has no discharge date.
CREATE TABLE admission (
    ad_ptno varchar(20) NOT NULL REFERENCES patient,
    ad_date timestamp NOT NULL,
    ad_dischargedate timestamp
);

-- The lines of OP receipts; rpc_code CN is a consultation fee renewal.
CREATE TABLE receiptline (
    rpc_slno varchar(20) NOT NULL,
    rpc_ptno varchar(20) NOT NULL REFERENCES patient,
    rpc_code varchar(10) NOT NULL,
    rpc_cacr varchar(2) NOT NULL,
    sc_code varchar(10) NOT NULL DEFAULT '',
    rpc_amount numeric(10,2) NOT NULL DEFAULT 0
);

-- Advance bookings. adc_consultfee is Y once the consultation fee is collected.
CREATE TABLE appointmentbooking (
    apbk_slno serial PRIMARY KEY,
    apbk_localhospitalcode varchar(10) NOT NULL REFERENCES multihospital,
    apbk_cappdate date NOT NULL,
    apbk_ptno varchar(20) NOT NULL REFERENCES patient,
    apbk_doctorcode varchar(10) NOT NULL REFERENCES doctor,
    apbk_sessioncode varchar(10) NOT NULL REFERENCES consultsession,
    apbk_token int,
    apbk_time time,
    apbk_cancel char(1) NOT NULL DEFAULT 'N',
    rpc_slno varchar(20),
    adc_consultfee char(1) NOT NULL DEFAULT 'N',
    adc_teleconsult char(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE blockedtoken (
    bt_doctorcode varchar(10) NOT NULL REFERENCES doctor,
    bt_date date NOT NULL,
    bt_token int NOT NULL
);

-- Outpatient visits. A visit made from a booking names it in vsc_app_bkslno and keeps its token.
CREATE TABLE visit (
    vsn_slno serial PRIMARY KEY,
    vsc_app_bkslno int REFERENCES appointmentbooking,
    vsn_token int,
    vsc_ptno varchar(20) NOT NULL REFERENCES patient,
    vsc_doctorcode varchar(10) NOT NULL REFERENCES doctor,
    vsc_sessioncode varchar(10),
    vsc_hospitalcode varchar(10) NOT NULL,
    vsc_opdcode varchar(10),
    vsc_usercode varchar(20),
    vsc_counter varchar(20),
    vsc_visitdate timestamp NOT NULL,
    vsd_date timestamp,
    vsc_type varchar(2),
    rpc_slno varchar(20),
    vsc_machine varchar(100),
    vsc_osuser varchar(100),
    vsc_module varchar(10),
    vsc_inhouse char(1),
    vsc_newinsurance boolean,
    vsc_insuranceno varchar(30),
    sc_code varchar(10),
    vsc_telecons char(1),
    vsc_confeerenewd char(1),
    vsn_serialno int,
    ptc_standby char(1),
    ptc_mrdserno varchar(20),
    vsc_cancel char(1),
    vsc_refreqhocode varchar(10),
    vsc_mlcode varchar(20),
    vsc_actslno varchar(20),
    vsc_isseparatebill varchar(2),
    vsc_taxreq char(1),
    vrq_slno varchar(20),
    vsc_eccode int,
    vsc_eccode_start int,
    vsc_userremarks varchar(200),
    vsc_visitkey varchar(100)
);
