-- Schema of the blood-bank tables that the Blood Requisition Form reads and writes.
-- Masters: blood groups, patients, departments, doctors, rooms, beds, indications,
-- admissions, blood components and RBC types. Requests: header, clinical details,
-- component rows, and the bags issued against a request.

CREATE TABLE bloodgroup (
    bg_code      varchar(10) PRIMARY KEY,
    bg_desc      varchar(20) NOT NULL
);

CREATE TABLE patient (
    ptc_ptno     varchar(20) PRIMARY KEY,
    ptc_ptname   varchar(100) NOT NULL,
    ptc_dob      date,
    ptc_sex      varchar(10),
    bg_code      varchar(10) REFERENCES bloodgroup
);

CREATE TABLE department (
    dpc_code     varchar(10) PRIMARY KEY,
    dpc_desc     varchar(100) NOT NULL
);

CREATE TABLE doctor (
    do_code      varchar(10) PRIMARY KEY,
    do_name      varchar(100) NOT NULL,
    do_regno     varchar(30),
    dpc_code     varchar(10) REFERENCES department
);

CREATE TABLE room (
    rmc_code     varchar(10) PRIMARY KEY,
    rmc_desc     varchar(100) NOT NULL
);

CREATE TABLE bed (
    bd_code      varchar(10) PRIMARY KEY,
    bd_no        varchar(20) NOT NULL,
    rmc_code     varchar(10) REFERENCES room
);

-- Indications for transfusion, each with the colour the form shows it in.
CREATE TABLE reason (
    rs_code      varchar(10) PRIMARY KEY,
    rsc_desc     varchar(100) NOT NULL,
    rsc_color    varchar(20)
);

-- An admission is current while it has no discharge date.
CREATE TABLE inpatient (
    ip_no            varchar(20) PRIMARY KEY,
    pt_no            varchar(20) NOT NULL REFERENCES patient,
    bd_code          varchar(10) REFERENCES bed,
    do_code          varchar(10) REFERENCES doctor,
    rs_code          varchar(10) REFERENCES reason,
    ip_admitdt       timestamp NOT NULL DEFAULT now(),
    ip_dischargedt   timestamp
);

CREATE TABLE component (
    bcm_code     varchar(10) PRIMARY KEY,
    bcm_desc     varchar(50) NOT NULL
);

-- Types of red blood cells, asked for with the RBC component only.
CREATE TABLE componenttype (
    bct_code     varchar(10) PRIMARY KEY,
    bct_desc     varchar(50) NOT NULL
);

CREATE SEQUENCE bloodrequest_seq;

CREATE TABLE bloodrequest (
    br_code                 varchar(20) NOT NULL,
    ho_code                 varchar(10) NOT NULL,
    br_ptno                 varchar(20) NOT NULL REFERENCES patient,
    br_bloodgroup           varchar(10),
    br_ipno                 varchar(20),
    br_bedno                varchar(10),
    br_indication           varchar(10) REFERENCES reason,
    br_requesteddoctor      varchar(10) REFERENCES doctor,
    br_commonremarks        varchar(250),
    br_pretransfuse         char(1),
    br_remarkpretransfuse   varchar(250),
    br_reasonpretransfuse   char(1),
    br_remarkreason         varchar(250),
    br_pregho               char(1),
    br_remarkspregho        varchar(250),
    br_requesteddt          timestamp,
    br_requireddt           timestamp,
    br_emergency            char(1),
    br_requesttype          char(1),
    br_grouptestlab         char(1),
    br_samplecollected      char(1),
    br_user                 varchar(20),
    br_createddt            timestamp NOT NULL DEFAULT now(),
    PRIMARY KEY (br_code, ho_code)
);

CREATE TABLE bloodrequestclinical (
    br_code                 varchar(20) NOT NULL,
    ho_code                 varchar(10) NOT NULL,
    brc_diagnosis           varchar(3500),
    brc_bloodborn           varchar(1),
    brc_bloodbornrem        varchar(200),
    brc_hb                  varchar(100),
    brc_freshfrozen         varchar(1),
    brc_platelet            varchar(1),
    brc_packedred           varchar(1),
    brc_required            varchar(1),
    brc_wholeblood          varchar(1),
    brc_cryoprecipitate     varchar(1),
    brc_reqothers           varchar(200),
    brc_hdnb                varchar(200),
    brc_stillbirth          varchar(1),
    PRIMARY KEY (br_code, ho_code),
    FOREIGN KEY (br_code, ho_code) REFERENCES bloodrequest ON DELETE CASCADE
);

CREATE TABLE bloodrequestdetl (
    br_code         varchar(20) NOT NULL,
    ho_code         varchar(10) NOT NULL,
    brd_sortorder   integer NOT NULL,
    bcm_code        varchar(10) NOT NULL REFERENCES component,
    bct_code        varchar(10) REFERENCES componenttype,
    brd_pints       integer NOT NULL,
    PRIMARY KEY (br_code, ho_code, brd_sortorder),
    FOREIGN KEY (br_code, ho_code) REFERENCES bloodrequest ON DELETE CASCADE
);

-- Bags cross-matched and issued against a request.
CREATE TABLE bagissue (
    br_code             varchar(20) NOT NULL,
    ho_code             varchar(10) NOT NULL,
    bbcm_timeofaction   timestamp NOT NULL,
    bcsd_finalbagno     varchar(30) NOT NULL,
    FOREIGN KEY (br_code, ho_code) REFERENCES bloodrequest
);
