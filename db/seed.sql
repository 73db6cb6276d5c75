-- WELNONO seed data; safe to load again.
INSERT INTO tblSystem VALUES (1, 'Welnono Bank', 'Welnono Bank Ltd', 'Core Banking', '2027-01-15') ON CONFLICT DO NOTHING;
INSERT INTO tblDelimiter VALUES ('GetIt', '/') ON CONFLICT DO NOTHING;
INSERT INTO tblBranch VALUES ('001', 'Head Office', 'USD', 'EN'), ('002', 'City Branch', 'USD', 'EN') ON CONFLICT DO NOTHING;
INSERT INTO tblUser VALUES ('MAKER1', 'Mary Maker', 'SIOPS', '001', 'EN'), ('CHECKER1', 'Carl Checker', 'SIOPS', '001', 'EN'), ('TELLER1', 'Tom Teller', 'TELLER', '001', 'EN') ON CONFLICT DO NOTHING;
INSERT INTO tblMenu VALUES
 ('SI00', NULL, 'SIMOD', 'Standing Instructions', '/UI_login.aspx', 'M', NULL, NULL),
 ('SI01', 'SI00', 'SISET', 'Standing Instructions > SI Settings', '/UL_SISettings_Add.aspx', 'S', 'SIS', 'S'),
 ('SI02', 'SI00', 'SIENQ', 'Standing Instructions > SI Enquiry', '/UL_SISettings_View.aspx', 'S', 'SIV', 'S')
 ON CONFLICT DO NOTHING;
INSERT INTO tblRoleMenu VALUES ('SIOPS', 'SI00', ''), ('SIOPS', 'SI01', 'NMVFCARDGUHEPLZ'), ('SIOPS', 'SI02', 'VGUHPLZ') ON CONFLICT DO NOTHING;
INSERT INTO tblCurrency VALUES ('USD', 'US Dollar'), ('EUR', 'Euro') ON CONFLICT DO NOTHING;
INSERT INTO tblOperation VALUES ('SB', 'Savings'), ('CA', 'Current Account') ON CONFLICT DO NOTHING;
INSERT INTO tblAccount VALUES
 ('SB0001', '001', 'SB', 'John Smith Savings', 'USD'), ('CA0001', '001', 'CA', 'Acme Current', 'USD'),
 ('SB0002', '002', 'SB', 'Jane Doe Savings', 'USD'), ('CA0009', '001', 'CA', 'Euro Current', 'EUR')
 ON CONFLICT DO NOTHING;
INSERT INTO tblResource VALUES
 ('SI01_PGCaption', 'EN', 'CAPTION', 'Standing Instruction Maintenance'),
 ('SI02_PGCaption', 'EN', 'CAPTION', 'Standing Instruction Enquiry'),
 ('SI01_CyID', 'EN', 'CAPTION', 'Currency'),
 ('P038', 'EN', 'MSG', ' Do you want to continue?'),
 ('P039', 'EN', 'MSG', 'Close the child screen first?'),
 ('SEC001', 'EN', 'MSG', 'You have no rights to this menu.'),
 ('SI001', 'EN', 'MSG', 'Standing instruction {0} already exists.'),
 ('SI002', 'EN', 'MSG', 'Standing instruction {0} not found.'),
 ('SI003', 'EN', 'MSG', '{0} is required.'),
 ('SI004', 'EN', 'MSG', '{0} {1} does not exist.'),
 ('SI005', 'EN', 'MSG', 'Account {0} is not in currency {1}.'),
 ('SI006', 'EN', 'MSG', 'At least one credit leg is required.'),
 ('SI007', 'EN', 'MSG', 'Credit leg {0}: the amount must be above 0.'),
 ('SI008', 'EN', 'MSG', 'Credit leg {0}: the start date is after the end date.'),
 ('SI009', 'EN', 'MSG', 'Credit leg {0}: freeze upto date is required when freeze is set.'),
 ('SI010', 'EN', 'MSG', 'Credit leg {0}: the start date is before the business date.'),
 ('SI011', 'EN', 'MSG', '{0} is not a valid date.'),
 ('SI012', 'EN', 'MSG', 'The user who confirmed the record cannot approve it.'),
 ('SI013', 'EN', 'MSG', 'Choose a frequency.'),
 ('SI014', 'EN', 'MSG', 'Nothing of standing instruction {0} is due for execution.'),
 ('SI020', 'EN', 'MSG', 'Standing instruction {0} saved as draft.'),
 ('SI021', 'EN', 'MSG', 'Standing instruction {0} confirmed, waiting for approval.'),
 ('SI022', 'EN', 'MSG', 'Standing instruction {0} approved.'),
 ('SI023', 'EN', 'MSG', 'Standing instruction {0} rejected.'),
 ('SI024', 'EN', 'MSG', 'Standing instruction {0} deleted.'),
 ('SI025', 'EN', 'MSG', '{0} credit leg(s) executed.')
 ON CONFLICT DO NOTHING;
