-- Schema of the dynamic form designer, applied by DataAccess when the database has no tables.
CREATE TABLE DD_DYN_FORM_MST (
    CK_CODE char(4) PRIMARY KEY,
    CKL_NAME varchar2(250) NOT NULL,
    CKL_TYPE char(1),
    CUSER varchar2(20),
    EDT_DATE date
);
CREATE TABLE DD_DYN_FORM_PAGE (
    CK_CODE char(4) NOT NULL,
    NPAGENO number(4) NOT NULL,
    CPAGENAME varchar2(50),
    PRIMARY KEY (CK_CODE, NPAGENO)
);
CREATE TABLE DD_DYN_FORM_GROUP (
    CKG_CODE char(4) PRIMARY KEY,
    CK_CODE char(4) NOT NULL,
    CKG_NAME varchar2(250) NOT NULL,
    CPARENT_GROUP char(4),
    NORDER number(4),
    NPAGENO number(4),
    CUSER varchar2(20),
    EDT_DATE date
);
CREATE TABLE DD_DYN_FORM_DET (
    CD_CODE char(4) PRIMARY KEY,
    CK_CODE char(4) NOT NULL,
    CKG_CODE char(4) NOT NULL,
    CKD_DESC varchar2(3000),
    CKD_ORDER number(4),
    CKD_STATUS char(1),
    CKD_CONTROL_TYPE char(1),
    CKD_COMBO_ENTRY varchar2(3000),
    CKD_OTHER char(1),
    CKD_OTHERCAPTION varchar2(250),
    CUSER varchar2(20),
    EDT_DATE date
);
-- Consultation visits; a visit recorded closed is no longer editable.
CREATE TABLE OP_VISIT (
    VISIT_NO varchar2(20),
    PT_NO varchar2(10),
    DO_CODE char(4),
    CLOSED char(1)
);
