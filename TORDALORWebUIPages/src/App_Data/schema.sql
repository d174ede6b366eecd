-- TORDALOR database (PostgreSQL, in place of DB2). Loaded once into database tordalor by run.sh start.
-- Times of jobs are text "yyyy/MM/dd HH:mm:ss".

-- Role: one digit 0-7, bit mask 4 user / 2 approver / 1 admin; 0 no rights (the shared Unknown account). NoLimitation '1' = no page limit.
CREATE TABLE IF NOT EXISTS users (
    serialno          varchar(64)  PRIMARY KEY,
    username          varchar(256) NOT NULL,
    password          varchar(256) NOT NULL DEFAULT '',
    role              char(1)      NOT NULL DEFAULT '4',
    groupcode         varchar(64)  NOT NULL DEFAULT '',
    approverserialno  varchar(64)  NOT NULL DEFAULT '',
    pagescurrent      integer      NOT NULL DEFAULT 0,
    pageslimitdefault integer      NOT NULL DEFAULT 0,
    pageslimitadded   integer      NOT NULL DEFAULT 0,
    pageslimitprinted integer      NOT NULL DEFAULT 0,
    nolimitation      char(1)      NOT NULL DEFAULT '0'
);

-- The one settings row. resettype: 1 every N days, 2 weekly, 3 monthly on day resetdate1, 4 month end,
-- 5 yearly (resetdate1 = month*100+day); resetdate1 for type 2: 1 = Sunday .. 7; resetdatetime = next reset.
CREATE TABLE IF NOT EXISTS syssetting (
    id                integer      PRIMARY KEY DEFAULT 1,
    webtimeout        integer      NOT NULL DEFAULT 20,
    webcontact        varchar(256) NOT NULL DEFAULT '',
    ldaphostname      varchar(256) NOT NULL DEFAULT '127.0.0.1',
    ldapport          integer      NOT NULL DEFAULT 389,
    ldapversion       integer      NOT NULL DEFAULT 3,
    ldapbasedn        varchar(512) NOT NULL DEFAULT 'dc=example,dc=com',
    ldapauthmethod    integer      NOT NULL DEFAULT 1,
    limitationenabled integer      NOT NULL DEFAULT 0,
    resettype         integer      NOT NULL DEFAULT 3,
    resetdate1        integer      NOT NULL DEFAULT 1,
    resettime         varchar(5)   NOT NULL DEFAULT '00:00',
    resetinterval     integer      NOT NULL DEFAULT 1,
    resetdatetime     timestamp    NOT NULL DEFAULT date_trunc('month', localtimestamp) + interval '1 month'
);

-- Print jobs. userserialno = users.serialno (or the unknown user's); pagescurrent = the user's total after this job.
CREATE TABLE IF NOT EXISTS jobinfo (
    jobid           serial       PRIMARY KEY,
    lcjobid         integer      NOT NULL DEFAULT 0,
    pbpjobid        integer      NOT NULL DEFAULT 0,
    username        varchar(512) NOT NULL DEFAULT '',
    userserialno    varchar(64)  NOT NULL DEFAULT '',
    approvername    varchar(512) NOT NULL DEFAULT '',
    description     varchar(512) NOT NULL DEFAULT '',
    computername    varchar(256) NOT NULL DEFAULT '',
    ipaddress       varchar(256) NOT NULL DEFAULT '',
    hostname        varchar(256) NOT NULL DEFAULT '',
    macaddress      varchar(256) NOT NULL DEFAULT '',
    starttime       varchar(32)  NOT NULL DEFAULT '',
    eventtime       varchar(32)  NOT NULL DEFAULT '',
    endtime         varchar(32)  NOT NULL DEFAULT '',
    documentname    varchar(512) NOT NULL DEFAULT '',
    pages           integer      NOT NULL DEFAULT 0,
    pagescurrent    integer      NOT NULL DEFAULT 0,
    papername       varchar(256) NOT NULL DEFAULT '',
    papersize       varchar(256) NOT NULL DEFAULT '',
    color           varchar(1)   NOT NULL DEFAULT '',
    duplex          varchar(1)   NOT NULL DEFAULT '',
    copies          integer      NOT NULL DEFAULT 0,
    printername     varchar(256) NOT NULL DEFAULT '',
    portname        varchar(256) NOT NULL DEFAULT '',
    application     varchar(256) NOT NULL DEFAULT '',
    os              varchar(256) NOT NULL DEFAULT '',
    header          varchar(1)   NOT NULL DEFAULT '',
    footer          varchar(1)   NOT NULL DEFAULT '',
    watermark       varchar(1)   NOT NULL DEFAULT '',
    dhi             varchar(1)   NOT NULL DEFAULT '',
    eventid         integer      NOT NULL DEFAULT 0,
    softwareversion text         NOT NULL DEFAULT '',
    settingversion  text         NOT NULL DEFAULT '',
    locallog        varchar(1)   NOT NULL DEFAULT '0'
);

CREATE TABLE IF NOT EXISTS printers (
    printername varchar(256) PRIMARY KEY,
    printable   boolean      NOT NULL DEFAULT true,
    limitation  boolean      NOT NULL DEFAULT false
);

-- Status text of a job's event ID (shown in the print log list and job detail).
CREATE TABLE IF NOT EXISTS eventmessages (
    eventid integer      PRIMARY KEY,
    message varchar(256) NOT NULL
);

INSERT INTO syssetting (id, webcontact) VALUES (1, 'システム管理者 (内線 0000)') ON CONFLICT DO NOTHING;
INSERT INTO users (serialno, username, password, role, groupcode) VALUES ('0000000001', 'isecadmin', 'admin123', '1', 'ADMIN') ON CONFLICT DO NOTHING;
INSERT INTO eventmessages (eventid, message) VALUES (1, '印刷要求'), (101, '直接印刷拒否'), (102, '直接印刷') ON CONFLICT DO NOTHING;
