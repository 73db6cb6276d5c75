-- WELNONO database (PostgreSQL). Loaded by run.sh; safe to load again.
CREATE TABLE IF NOT EXISTS tblSystem (SysId int PRIMARY KEY, BnkName varchar(60), CmpName varchar(60), PrdDesc varchar(60), BusnsDt date NOT NULL);
CREATE TABLE IF NOT EXISTS tblDelimiter (Purpose varchar(20) PRIMARY KEY, Delimiter varchar(5) NOT NULL);
CREATE TABLE IF NOT EXISTS tblResource (ResKey varchar(60), LangId varchar(5), ResType varchar(10), ResValue varchar(400), PRIMARY KEY (ResKey, LangId, ResType));
CREATE TABLE IF NOT EXISTS tblAuditTrail (AudId serial PRIMARY KEY, UnqId varchar(100), AudType varchar(20), UsrId varchar(20), MnuId varchar(20), AudDate varchar(20), Action varchar(30), LogTime timestamp DEFAULT now());
CREATE TABLE IF NOT EXISTS tblBranch (BrId varchar(10) PRIMARY KEY, BrName varchar(60), CyId varchar(5), DefLangId varchar(5));
CREATE TABLE IF NOT EXISTS tblUser (UsrId varchar(20) PRIMARY KEY, UsrName varchar(60), JobRole varchar(20), BrId varchar(10), LangId varchar(5));
CREATE TABLE IF NOT EXISTS tblMenu (MId varchar(20) PRIMARY KEY, ParentMId varchar(20), ScrId varchar(20), MenuPath varchar(200), Link varchar(200), MnuType varchar(2), ScrAcronym varchar(10), ScrType varchar(2));
CREATE TABLE IF NOT EXISTS tblRoleMenu (JobRole varchar(20), MId varchar(20), AccessRights varchar(30), PRIMARY KEY (JobRole, MId));
CREATE TABLE IF NOT EXISTS tblCurrency (CyId varchar(5) PRIMARY KEY, CyName varchar(60));
CREATE TABLE IF NOT EXISTS tblOperation (OprtnId varchar(10) PRIMARY KEY, OprtnName varchar(60));
CREATE TABLE IF NOT EXISTS tblAccount (AcctId varchar(20) PRIMARY KEY, BrId varchar(10), OprtnId varchar(10), AcctName varchar(60), CyId varchar(5));
-- SI copies by RecState: D draft, U unauthorised, A authorised, H history (HistNo 1, 2, ...)
CREATE TABLE IF NOT EXISTS SI_tTskSIHdr (OprBrID varchar(10), SIID varchar(20), RecState char(1), HistNo int DEFAULT 0, CyID varchar(5), SIDescr varchar(1000), Dr_OprtnID varchar(10), Dr_AcctID varchar(20), InActive varchar(1), FreqDet varchar(400), Frequency varchar(100), MakerId varchar(20), ModifiedBy varchar(20), ModifiedDate varchar(30), PRIMARY KEY (OprBrID, SIID, RecState, HistNo));
CREATE TABLE IF NOT EXISTS SI_tTskSIDetl (OprBrID varchar(10), SIID varchar(20), RecState char(1), HistNo int DEFAULT 0, SeqNo int, Cr_BrID varchar(10), Cr_OprtnID varchar(10), Cr_AcctID varchar(20), Cr_Amt numeric(18,2), StartDt date, EndDt date, LstExecDt date, NxtExecDt date, "freeze" varchar(1), FreezeUpto date, CarryForward varchar(1), MaxTimes int, ResetFailure varchar(1), ExecCount int NOT NULL DEFAULT 0, PRIMARY KEY (OprBrID, SIID, RecState, HistNo, SeqNo));
