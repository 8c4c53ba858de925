-- WELNONO schema and seed: run once when the database file is made.
CREATE TABLE SAM_tBrMst (BrId TEXT PRIMARY KEY, BrName TEXT, BnkName TEXT, BusnsDt TEXT, CyId TEXT, DefLangId TEXT, CmpName TEXT, PrdDesc TEXT);
CREATE TABLE SAM_tUsrMst (UsrId TEXT PRIMARY KEY, UsrName TEXT, JobRole TEXT, BrId TEXT, LangId TEXT);
CREATE TABLE SAM_tMnuMst (MId TEXT PRIMARY KEY, ScrId TEXT, MnuName TEXT, MenuPath TEXT, ParentMId TEXT, Link TEXT, MnuType TEXT, GetItCode TEXT, ScrType TEXT, MainTable TEXT);
CREATE TABLE SAM_tJobRoleRights (JobRole TEXT, MId TEXT, AccessRights TEXT, PRIMARY KEY (JobRole, MId));
CREATE TABLE SAM_tResource (ResKey TEXT, LangId TEXT, ResType TEXT, ResValue TEXT, PRIMARY KEY (ResKey, LangId, ResType));
CREATE TABLE SAM_tAuditTrail (AudId INTEGER PRIMARY KEY AUTOINCREMENT, SessionId TEXT, AudType TEXT, UsrId TEXT, MId TEXT, AudDate TEXT, Action TEXT, AudTime TEXT);
CREATE TABLE SAM_tListItem (Purpose TEXT, ItemText TEXT, ItemValue TEXT, SortOrd INTEGER);
-- Addresses: RefType CUS (customer) and NOM (nominee) for the masters, INSCUS and INSNOM for a policy record.
CREATE TABLE SAM_tAddDetl (RefType TEXT, RefID TEXT, RecKind TEXT, SlNo INTEGER, Address TEXT);
CREATE TABLE DEP_tPrdMst (PrdID TEXT PRIMARY KEY, PrdName TEXT);
CREATE TABLE CIF_tCusMst (CusBrID TEXT, CusID TEXT, CusName TEXT, PRIMARY KEY (CusBrID, CusID));
CREATE TABLE DEP_tAcctMst (BrID TEXT, PrdID TEXT, AcctID TEXT, AcctLName TEXT, CusBrID TEXT, CusID TEXT, PRIMARY KEY (BrID, PrdID, AcctID));
CREATE TABLE DEP_tApplntNomneeDetl (NominID TEXT PRIMARY KEY, BrId TEXT, Title TEXT, Initial TEXT, ApplnLName TEXT);
CREATE TABLE INS_tPolicyMst (PolicyID TEXT PRIMARY KEY, PolicyDescr TEXT, PolicyTypeID TEXT);
CREATE TABLE INS_tPolicyTypeMst (PolicyTypeID TEXT PRIMARY KEY, PolicyTypeDescr TEXT);
CREATE TABLE INS_tAgentMst (AgentID TEXT PRIMARY KEY, AgentName TEXT);
CREATE TABLE INS_tDDCMst (DDCID TEXT PRIMARY KEY, DDCName TEXT);
CREATE TABLE INS_tInsCmpMst (InsCmpID TEXT PRIMARY KEY, InsCmpName TEXT);
-- Policy records: RecKind A authorised, U unauthorised, F draft, H the version the last authorised change replaced.
CREATE TABLE INS_tInstEnt (BrID TEXT, PrdID TEXT, AcctID TEXT, RecKind TEXT, CusBrID TEXT, CusID TEXT, AcctLName TEXT, PolicyID TEXT, PolicyTypeID TEXT,
  PolicyNo TEXT, InsStDt TEXT, DurationYrs REAL, InsExpDt TEXT, PremFreq TEXT, SumAssured REAL, PremAmount REAL, RepAgent TEXT, AgentID TEXT, DDCID TEXT,
  AreaCd TEXT, Loantype TEXT, LoanAcctNo TEXT, AccountDet TEXT, IfExist TEXT, ModifiedStatus TEXT, MakerId TEXT, MakeDt TEXT, CheckerId TEXT, ChkDt TEXT,
  PRIMARY KEY (BrID, PrdID, AcctID, RecKind));
CREATE TABLE DEP_tAcctNominLnk (BrID TEXT, PrdID TEXT, AcctID TEXT, RecKind TEXT, SlNo INTEGER, NominID TEXT, NominReln TEXT, NomBrID TEXT);
-- Commissions: RecKind as for the policy records; the rows are the payments (amount and cheque).
CREATE TABLE INS_tCommsnDetls (BrID TEXT, PrdID TEXT, AcctID TEXT, RecKind TEXT, BusnsDt TEXT, CommAmt REAL, Remarks TEXT, LstPremDt TEXT, LstPremAmt REAL,
  InsCmpID TEXT, ChqNo TEXT, ChqDt TEXT, DisbToBr TEXT, DisbDt TEXT, ModifiedStatus TEXT, MakerId TEXT, MakeDt TEXT, CheckerId TEXT, ChkDt TEXT,
  PRIMARY KEY (BrID, PrdID, AcctID, RecKind));
CREATE TABLE INS_tCommsnRows (BrID TEXT, PrdID TEXT, AcctID TEXT, RecKind TEXT, SlNo INTEGER, CommAmt REAL, ChqNo TEXT, ChqDt TEXT);

INSERT INTO SAM_tBrMst VALUES ('BR01', 'Head Office Branch', 'Welnono Bank', '2026-12-14', 'LKR', 'EN', 'Welnono Bank PLC', 'Core Banking - Insurance');
INSERT INTO SAM_tBrMst VALUES ('BR02', 'City Branch', 'Welnono Bank', '2026-12-14', 'LKR', 'EN', 'Welnono Bank PLC', 'Core Banking - Insurance');
INSERT INTO SAM_tUsrMst VALUES ('MAKER1', 'Maker One', 'OPR', 'BR01', 'EN');
INSERT INTO SAM_tUsrMst VALUES ('CHECKER1', 'Checker One', 'OPR', 'BR01', 'EN');
INSERT INTO SAM_tUsrMst VALUES ('TELLER1', 'Teller One', 'TLR', 'BR01', 'EN');

INSERT INTO SAM_tMnuMst VALUES ('M001', '', 'Main Menu', 'Main', '', '/UI_login.aspx', 'M', '', '', '');
INSERT INTO SAM_tMnuMst VALUES ('M100', '', 'Insurance', 'Main > Insurance', 'M001', '/UI_login.aspx', 'M', '', '', '');
INSERT INTO SAM_tMnuMst VALUES ('M101', 'INSINSTENT', 'Policy Instance Entry', 'Main > Insurance > Policy Instance Entry', 'M100', '/UL_INS_InstanceEnt_Add.aspx', 'S', 'INSENT', 'S', 'INS_tInstEnt');
INSERT INTO SAM_tMnuMst VALUES ('M102', 'INSINSTVIEW', 'Policy Instance View', 'Main > Insurance > Policy Instance View', 'M100', '/UL_INS_InstanceEnt_View.aspx', 'S', 'INSVIEW', 'S', '');
INSERT INTO SAM_tMnuMst VALUES ('M103', 'INSCOMMSN', 'Insurance Commission', 'Main > Insurance > Insurance Commission', 'M100', '/UL_INS_CommsnDetls_Add.aspx', 'S', 'INSCOM', 'S', 'INS_tCommsnDetls');
INSERT INTO SAM_tJobRoleRights VALUES ('OPR', 'M001', '');
INSERT INTO SAM_tJobRoleRights VALUES ('OPR', 'M100', '');
INSERT INTO SAM_tJobRoleRights VALUES ('OPR', 'M101', 'NMDVZLFGCARUHP');
INSERT INTO SAM_tJobRoleRights VALUES ('OPR', 'M102', 'NMDVZLFGCARUHP');
INSERT INTO SAM_tJobRoleRights VALUES ('OPR', 'M103', 'NMDVZLFGCARUHP');
INSERT INTO SAM_tJobRoleRights VALUES ('TLR', 'M001', '');
INSERT INTO SAM_tJobRoleRights VALUES ('TLR', 'M100', '');

INSERT INTO SAM_tListItem VALUES ('premium', 'Monthly', 'M', 1);
INSERT INTO SAM_tListItem VALUES ('premium', 'Quarterly', 'Q', 2);
INSERT INTO SAM_tListItem VALUES ('premium', 'Half Yearly', 'H', 3);
INSERT INTO SAM_tListItem VALUES ('premium', 'Yearly', 'Y', 4);
INSERT INTO SAM_tListItem VALUES ('Title', 'Mr', 'MR', 1);
INSERT INTO SAM_tListItem VALUES ('Title', 'Mrs', 'MRS', 2);
INSERT INTO SAM_tListItem VALUES ('Title', 'Miss', 'MISS', 3);
INSERT INTO SAM_tListItem VALUES ('Title', 'Dr', 'DR', 4);

INSERT INTO DEP_tPrdMst VALUES ('SB', 'Savings Account');
INSERT INTO DEP_tPrdMst VALUES ('LN', 'Housing Loan');
INSERT INTO CIF_tCusMst VALUES ('BR01', 'C1001', 'Nimal Perera');
INSERT INTO CIF_tCusMst VALUES ('BR01', 'C1002', 'Kamala Silva');
INSERT INTO CIF_tCusMst VALUES ('BR01', 'C1003', 'Sunil Fernando');
INSERT INTO DEP_tAcctMst VALUES ('BR01', 'SB', '1001', 'Nimal Perera - Savings', 'BR01', 'C1001');
INSERT INTO DEP_tAcctMst VALUES ('BR01', 'SB', '1002', 'Kamala Silva - Savings', 'BR01', 'C1002');
INSERT INTO DEP_tAcctMst VALUES ('BR01', 'SB', '1003', 'Sunil Fernando - Savings', 'BR01', 'C1003');
INSERT INTO DEP_tAcctMst VALUES ('BR01', 'SB', '1004', 'Nimal Perera - Second Savings', 'BR01', 'C1001');
INSERT INTO DEP_tAcctMst VALUES ('BR01', 'SB', '1005', 'Kamala Silva - Second Savings', 'BR01', 'C1002');
INSERT INTO DEP_tAcctMst VALUES ('BR01', 'LN', '2001', 'Sunil Fernando - Housing Loan', 'BR01', 'C1003');
INSERT INTO DEP_tApplntNomneeDetl VALUES ('N01', 'BR01', 'MRS', 'K', 'Perera');
INSERT INTO DEP_tApplntNomneeDetl VALUES ('N02', 'BR01', 'MR', 'A', 'Perera');
INSERT INTO DEP_tApplntNomneeDetl VALUES ('N03', 'BR02', 'MISS', 'S', 'Silva');
INSERT INTO SAM_tAddDetl VALUES ('CUS', 'C1001', 'A', 0, '<ADDRESS><ADDR><Line1>12 Lake Road</Line1><Line2>Kandy</Line2><City>Kandy</City><PinCode>20000</PinCode></ADDR></ADDRESS>');
INSERT INTO SAM_tAddDetl VALUES ('CUS', 'C1002', 'A', 0, '<ADDRESS><ADDR><Line1>4 Temple Lane</Line1><Line2>Galle Fort</Line2><City>Galle</City><PinCode>80000</PinCode></ADDR></ADDRESS>');
INSERT INTO SAM_tAddDetl VALUES ('CUS', 'C1003', 'A', 0, '<ADDRESS><ADDR><Line1>88 Hill Street</Line1><Line2>Dehiwala</Line2><City>Colombo</City><PinCode>10350</PinCode></ADDR></ADDRESS>');
INSERT INTO SAM_tAddDetl VALUES ('NOM', 'N01', 'A', 0, '<ADDRESS><ADDR><Line1>12 Lake Road</Line1><Line2>Kandy</Line2><City>Kandy</City><PinCode>20000</PinCode></ADDR></ADDRESS>');
INSERT INTO SAM_tAddDetl VALUES ('NOM', 'N02', 'A', 0, '<ADDRESS><ADDR><Line1>7 Station Road</Line1><Line2>Peradeniya</Line2><City>Kandy</City><PinCode>20400</PinCode></ADDR></ADDRESS>');
INSERT INTO SAM_tAddDetl VALUES ('NOM', 'N03', 'A', 0, '<ADDRESS><ADDR><Line1>21 Beach Road</Line1><Line2>Unawatuna</Line2><City>Galle</City><PinCode>80600</PinCode></ADDR></ADDRESS>');
INSERT INTO INS_tPolicyTypeMst VALUES ('LIFE', 'Life Insurance');
INSERT INTO INS_tPolicyTypeMst VALUES ('PROP', 'Property Insurance');
INSERT INTO INS_tPolicyMst VALUES ('POL01', 'Endowment Life Plan', 'LIFE');
INSERT INTO INS_tPolicyMst VALUES ('POL02', 'Home Protection Plan', 'PROP');
INSERT INTO INS_tAgentMst VALUES ('AG01', 'Ruwan Jayasinghe');
INSERT INTO INS_tAgentMst VALUES ('AG02', 'Dilani Wickrama');
INSERT INTO INS_tDDCMst VALUES ('DDC01', 'Central Collection Centre');
INSERT INTO INS_tDDCMst VALUES ('DDC02', 'Southern Collection Centre');
INSERT INTO INS_tInsCmpMst VALUES ('IC01', 'Lanka Life Assurance');
INSERT INTO INS_tInsCmpMst VALUES ('IC02', 'Island General Insurance');

INSERT INTO SAM_tResource VALUES ('P038', 'EN', 'MSG', ' Do you want to go on?');
INSERT INTO SAM_tResource VALUES ('P039', 'EN', 'MSG', 'Do you want to open the child screen?');
INSERT INTO SAM_tResource VALUES ('SAM001', 'EN', 'MSG', 'You have no rights to open this screen.');
INSERT INTO SAM_tResource VALUES ('INS001', 'EN', 'MSG', 'Enter the branch, product and account.');
INSERT INTO SAM_tResource VALUES ('INS002', 'EN', 'MSG', 'The account is not known.');
INSERT INTO SAM_tResource VALUES ('INS003', 'EN', 'MSG', 'A record already exists for this account.');
INSERT INTO SAM_tResource VALUES ('INS004', 'EN', 'MSG', 'No record exists for this account.');
INSERT INTO SAM_tResource VALUES ('INS005', 'EN', 'MSG', 'No draft exists for this account.');
INSERT INTO SAM_tResource VALUES ('INS006', 'EN', 'MSG', 'No unauthorised record exists for this account.');
INSERT INTO SAM_tResource VALUES ('INS007', 'EN', 'MSG', 'No history exists for this account.');
INSERT INTO SAM_tResource VALUES ('INS008', 'EN', 'MSG', 'The record is saved and waits for authorisation.');
INSERT INTO SAM_tResource VALUES ('INS009', 'EN', 'MSG', 'The draft is saved.');
INSERT INTO SAM_tResource VALUES ('INS010', 'EN', 'MSG', 'The record is authorised.');
INSERT INTO SAM_tResource VALUES ('INS011', 'EN', 'MSG', 'The record is rejected.');
INSERT INTO SAM_tResource VALUES ('INS012', 'EN', 'MSG', 'The record is deleted.');
INSERT INTO SAM_tResource VALUES ('INS013', 'EN', 'MSG', 'You are authorising your own entry.');
INSERT INTO SAM_tResource VALUES ('INS014', 'EN', 'MSG', 'The record waits for authorisation: authorise or reject it first.');
INSERT INTO SAM_tResource VALUES ('INS015', 'EN', 'MSG', 'The customer is not known.');
INSERT INTO SAM_tResource VALUES ('INS016', 'EN', 'MSG', 'The nominee is not known.');
INSERT INTO SAM_tResource VALUES ('INS017', 'EN', 'MSG', 'Enter the policy, the start date, a duration and a premium frequency.');
INSERT INTO SAM_tResource VALUES ('INS018', 'EN', 'MSG', 'The policy is not known.');
INSERT INTO SAM_tResource VALUES ('INS019', 'EN', 'MSG', 'The agent is not known.');
INSERT INTO SAM_tResource VALUES ('INS020', 'EN', 'MSG', 'The DDC is not known.');
INSERT INTO SAM_tResource VALUES ('INS021', 'EN', 'MSG', 'No policy has been entered for this account.');
INSERT INTO SAM_tResource VALUES ('INS022', 'EN', 'MSG', 'The insurance company is not known.');
INSERT INTO SAM_tResource VALUES ('INS023', 'EN', 'MSG', 'Enter the commission amount and the insurance company.');
INSERT INTO SAM_tResource VALUES ('INS024', 'EN', 'MSG', 'The report is ready.');
INSERT INTO SAM_tResource VALUES ('M101_PGCaption', 'EN', 'CAPTION', 'Policy Instance Entry');
INSERT INTO SAM_tResource VALUES ('M101_AcctID', 'EN', 'CAPTION', 'Account No');
INSERT INTO SAM_tResource VALUES ('M101_CusID', 'EN', 'CAPTION', 'Customer ID');
INSERT INTO SAM_tResource VALUES ('M101_RepAgent', 'EN', 'CAPTION', 'Bank Agent');
INSERT INTO SAM_tResource VALUES ('M102_PGCaption', 'EN', 'CAPTION', 'Policy Instance View');
INSERT INTO SAM_tResource VALUES ('M103_PGCaption', 'EN', 'CAPTION', 'Insurance Commission Details');
