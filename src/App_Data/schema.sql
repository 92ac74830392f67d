-- Tables of the out-patient consultation page (PostgreSQL)
CREATE TABLE IF NOT EXISTS patient (
    pt_no varchar(20) PRIMARY KEY,
    ptc_ptname varchar(100) NOT NULL,
    ptc_sex char(1),
    blgroup varchar(10),
    ptd_dob date NOT NULL,
    ptc_mobile varchar(50),
    ptc_insurancecompany varchar(100),
    ptc_loadd1 varchar(100),
    ptc_loadd2 varchar(100),
    ptc_loadd3 varchar(100),
    ptc_loadd4 varchar(100),
    ptc_lopin varchar(20),
    ptalertremarks varchar(2000),
    occupation varchar(100),
    patientphoto varchar(200),
    ptc_pttype char(2),          -- VI: VIP, VV: VVIP
    infectionstatus char(2)      -- CN: contagious, VL: vulnerable
);

CREATE TABLE IF NOT EXISTS doctor (
    docode varchar(20) PRIMARY KEY,
    salutation varchar(20),
    docname varchar(100) NOT NULL,
    docqualification varchar(100)
);

CREATE TABLE IF NOT EXISTS doctorsettings (
    docode varchar(20) PRIMARY KEY,
    fixedconsultpanel int NOT NULL DEFAULT 0    -- 1: menu, 2: patient panel, 3: both
);

CREATE TABLE IF NOT EXISTS hospitalsettings (
    webimagepath varchar(200)
);

CREATE TABLE IF NOT EXISTS scheme (
    schemecode varchar(20) PRIMARY KEY,
    schemedesc varchar(100)
);

-- One row for each doctor a visit goes to
CREATE TABLE IF NOT EXISTS visit (
    visitno varchar(20),
    docode varchar(20),
    pt_no varchar(20) NOT NULL,
    vsc_status char(1),          -- P, B, V: pre-consulted
    schemecode varchar(20),
    inscode varchar(20),
    emergency char(1) NOT NULL DEFAULT 'N',
    rsltready char(1) NOT NULL DEFAULT 'N',
    freevisit char(1) NOT NULL DEFAULT 'N',
    isdonor char(1) NOT NULL DEFAULT 'N',
    PRIMARY KEY (visitno, docode)
);

CREATE TABLE IF NOT EXISTS nursenote (
    noteid serial PRIMARY KEY,
    pt_no varchar(20) NOT NULL,
    visitno varchar(20) NOT NULL,
    notetype char(1) NOT NULL,   -- V: vitals, A: assessment
    notetext varchar(2000)
);

CREATE TABLE IF NOT EXISTS allergy (
    allergyid serial PRIMARY KEY,
    pt_no varchar(20) NOT NULL,
    category varchar(1) NOT NULL DEFAULT '',   -- D: medicine, X: other, empty: the overall note
    genericname varchar(100),
    medicineitem varchar(100),
    algytype varchar(50),
    otherallergy varchar(200)
);

CREATE TABLE IF NOT EXISTS menugroup (
    menugroupid int PRIMARY KEY,
    menugroup varchar(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS menu (
    menuid int PRIMARY KEY,
    menugroupid int NOT NULL REFERENCES menugroup,
    menuname varchar(100) NOT NULL,
    menuurl varchar(500),
    modulecode varchar(10) NOT NULL
);

CREATE TABLE IF NOT EXISTS usermenu (
    hocode varchar(20),
    usercode varchar(20),
    menuid int REFERENCES menu,
    PRIMARY KEY (hocode, usercode, menuid)
);
