-- A small made-up session for the Reports database: every report and lookup finds rows.
INSERT INTO table_legislators VALUES
  (1, 'AKANA', 'H'), (2, 'BELL', 'S'), (3, 'CHUN', 'H'), (4, 'DIAZ', 'S'), (5, 'EVANS', 'H');

INSERT INTO table_package VALUES
  (1, 'GOV', 'Governor''s Package'), (2, 'MAJ', 'Majority Package'), (3, NULL, 'Empty Package');

INSERT INTO table_measure (p_key, type, number, measure_title, report_title, description, draft_hse, draft_sen,
  draft_conf, qual_conam, qual_approp, html_filename, pdf_filename, doc_filename, gm_filename, gm_type, adv_cons,
  active, carryover, package_acro) VALUES
  (1, 'HB', 12, 'RELATING TO TAXATION.', 'Income Tax Credit', 'Creates a refundable income tax credit, for low-income working families.', 1, 1, 1, 0, 1, 'HB12_CD1_.htm', 'HB12_CD1_.pdf', 'HB12_CD1_.doc', NULL, NULL, 0, 1, 0, 'GOV'),
  (2, 'HB', 45, 'RELATING TO EDUCATION.', 'School Repairs', 'Appropriates funds for school repairs.', 2, 1, 0, 0, 1, 'HB45_SD1_.htm', 'HB45_SD1_.pdf', NULL, 'GM1101_.pdf', NULL, 0, 1, 1, 'MAJ'),
  (3, 'HB', 101, 'RELATING TO HIGHWAYS.', 'Highway Safety', 'Lowers the speed limit near schools.', 1, 0, 0, 0, 0, 'HB101_HD1_.htm', 'HB101_HD1_.pdf', NULL, NULL, NULL, 0, 0, 0, NULL),
  (4, 'SB', 7, 'RELATING TO WATER.', 'Water Rights', 'Clarifies the protection of stream flows.', 1, 2, 1, 0, 0, 'SB7_CD1_.htm', 'SB7_CD1_.pdf', NULL, NULL, NULL, 0, 1, 1, 'GOV'),
  (5, 'SB', 230, 'RELATING TO AGRICULTURE.', 'Farm Loans', 'Expands the agricultural loan program.', 1, 1, 0, 0, 1, 'SB230_HD1_.htm', 'SB230_HD1_.pdf', NULL, 'GM1102_.pdf', NULL, 0, 1, 0, NULL),
  (6, 'SB', 315, 'RELATING TO ENERGY.', 'Solar Permits', 'Speeds up permits for rooftop solar.', 0, 1, 0, 0, 0, 'SB315_SD1_.htm', 'SB315_SD1_.pdf', NULL, NULL, NULL, 0, 0, 1, NULL),
  (7, 'HR', 3, 'URGING THE PROTECTION OF CORAL REEFS.', 'Coral Reefs', 'Urges the protection of coral reefs.', 0, 0, 0, 0, 0, 'HR3_.htm', 'HR3_.pdf', NULL, NULL, NULL, 0, 1, 0, NULL),
  (8, 'HR', 9, 'RECOGNIZING VOLUNTEER FIREFIGHTERS.', 'Volunteer Firefighters', 'Recognizes volunteer firefighters.', 0, 0, 0, 0, 0, 'HR9_.htm', 'HR9_.pdf', NULL, NULL, NULL, 0, 1, 0, NULL),
  (9, 'SR', 4, 'REQUESTING AN AUDIT OF THE HARBORS DIVISION.', 'Harbors Audit', 'Requests an audit of the harbors division.', 0, 0, 0, 0, 0, 'SR4_.htm', 'SR4_.pdf', NULL, NULL, NULL, 0, 1, 0, NULL),
  (10, 'SR', 11, 'HONORING THE STATE SPELLING BEE CHAMPION.', 'Spelling Bee', 'Honors the state spelling bee champion.', 0, 0, 0, 0, 0, 'SR11_.htm', 'SR11_.pdf', NULL, NULL, NULL, 0, 1, 0, NULL),
  (11, 'HCR', 2, 'REQUESTING A STUDY OF RENTAL HOUSING.', 'Rental Housing', 'Requests a study of rental housing.', 1, 0, 0, 0, 0, 'HCR2_HD1_.htm', 'HCR2_HD1_.pdf', NULL, NULL, NULL, 0, 1, 0, NULL),
  (12, 'HCR', 6, 'URGING BETTER BUS SERVICE.', 'Bus Service', 'Urges better rural bus service.', 0, 1, 0, 0, 0, 'HCR6_SD1_.htm', 'HCR6_SD1_.pdf', NULL, NULL, NULL, 0, 1, 0, NULL),
  (13, 'SCR', 1, 'REQUESTING A TASK FORCE ON INVASIVE SPECIES.', 'Invasive Species', 'Convenes a task force on invasive species.', 0, 0, 0, 0, 0, 'SCR1_.htm', 'SCR1_.pdf', NULL, NULL, NULL, 0, 1, 0, NULL),
  (14, 'SCR', 8, 'SUPPORTING LOCAL FISHERIES.', 'Local Fisheries', 'Supports local fisheries.', 1, 0, 0, 0, 0, 'SCR8_HD1_.htm', 'SCR8_HD1_.pdf', NULL, NULL, NULL, 0, 0, 0, NULL),
  (15, 'GM', 501, 'NOMINATION: BOARD OF EDUCATION.', 'Board of Education', 'Nominates a member of the board of education.', 0, 0, 0, 0, 0, 'GM501_.htm', 'GM501_.pdf', NULL, NULL, 1, 1, 1, 0, NULL),
  (16, 'GM', 502, 'ANNUAL REPORT OF THE BUDGET OFFICE.', 'Budget Report', 'Transmits the annual budget report.', 0, 0, 0, 0, 0, 'GM502_.htm', 'GM502_.pdf', NULL, NULL, 2, 0, 1, 0, NULL),
  (17, 'GM', 503, 'REPORT ON JUDICIAL NOMINEES.', 'Judicial Nominees', 'Reports on judicial nominees.', 0, 0, 0, 0, 0, 'GM503_.htm', 'GM503_.pdf', NULL, NULL, 2, 1, 1, 0, NULL),
  (18, 'JC', 1, 'REPORT OF THE JUDICIARY.', 'Judiciary Report', 'Transmits the judiciary annual report.', 0, 0, 0, 0, 0, 'JC1_.htm', 'JC1_.pdf', NULL, NULL, 2, 0, 1, 0, NULL),
  (19, 'MC', 2, 'LETTER FROM THE MAYOR.', 'Mayor''s Letter', 'Transmits a letter from the mayor.', 0, 0, 0, 0, 0, 'MC2_.htm', 'MC2_.pdf', NULL, NULL, 2, 0, 1, 0, NULL),
  (20, 'DC', 3, 'REPORT OF THE DEPARTMENT OF HEALTH.', 'Health Report', 'Transmits the department of health report.', 0, 0, 0, 0, 0, 'DC3_.htm', 'DC3_.pdf', NULL, NULL, 2, 0, 1, 0, NULL),
  (21, 'HB', 800, 'RELATING TO LIBRARIES.', 'Library Hours', 'Extends public library hours.', 0, 0, 0, 0, 0, NULL, NULL, NULL, NULL, NULL, 0, 1, 0, NULL),
  (22, 'SB', 1000, 'PROPOSING AN AMENDMENT TO THE CONSTITUTION.', 'Term Limits', 'Proposes term limits for legislators.', 1, 1, 0, 1, 0, 'SB1000_HD1_.htm', 'SB1000_HD1_.pdf', NULL, NULL, NULL, 0, 1, 0, NULL),
  (23, 'HB', 900, 'PROPOSING AN AMENDMENT TO THE CONSTITUTION.', 'Bail Reform', 'Proposes an amendment on bail.', 1, 0, 0, 1, 0, 'HB900_HD1_.htm', 'HB900_HD1_.pdf', NULL, NULL, NULL, 0, 1, 0, NULL);

INSERT INTO table_introducer VALUES
  (1, 1, 1), (1, 3, 2), (2, 3, 1), (3, 5, 1), (4, 2, 1), (4, 4, 2), (5, 4, 1), (22, 2, 1), (23, 1, 1);

INSERT INTO table_status (status_key, p_key, type, number, sortorder, chamber, status_date, status, code) VALUES
  (1, 1, 'HB', 12, 1, 'H', '2027-01-20', 'Introduced and Pass First Reading.', NULL),
  (2, 1, 'HB', 12, 2, 'S', '2027-03-10', 'Passed Third Reading.', NULL),
  (3, 1, 'HB', 12, 3, 'D', '2027-06-20', 'Became law without the Governor''s signature, Act 001.', 2965),
  (4, 2, 'HB', 45, 1, 'H', '2027-01-22', 'Introduced and Pass First Reading.', NULL),
  (5, 2, 'HB', 45, 2, 'D', '2027-06-10', 'Notice of intent to veto.', 2959),
  (6, 2, 'HB', 45, 3, 'D', '2027-06-24', 'Notice of intent to veto, amended list.', 2959),
  (7, 2, 'HB', 45, 4, 'H', '2027-07-10', 'Veto overridden.', 2963),
  (8, 3, 'HB', 101, 1, 'H', '2027-01-23', 'Referred to TRN, JUD.', NULL),
  (9, 4, 'SB', 7, 1, 'S', '2027-01-21', 'Introduced and Passed First Reading.', NULL),
  (10, 4, 'SB', 7, 2, 'D', '2027-06-20', 'Became law without the Governor''s signature, Act 002.', 2965),
  (11, 5, 'SB', 230, 1, 'S', '2027-01-24', 'Introduced and Passed First Reading.', NULL),
  (12, 5, 'SB', 230, 2, 'D', '2027-06-12', 'Notice of intent to veto.', 2959),
  (13, 5, 'SB', 230, 3, 'S', '2027-07-10', 'Veto overridden.', 2963),
  (14, 7, 'HR', 3, 1, 'H', '2027-03-01', 'Adopted.', NULL),
  (15, 9, 'SR', 4, 1, 'S', '2027-03-02', 'Adopted.', NULL),
  (16, 11, 'HCR', 2, 1, 'H', '2027-04-01', 'Adopted in final form.', NULL),
  (17, 13, 'SCR', 1, 1, 'S', '2027-04-02', 'Adopted in final form.', NULL),
  (18, 15, 'GM', 501, 1, 'S', '2027-02-01', 'Received and referred to EDU.', NULL),
  (19, 16, 'GM', 502, 1, 'H', '2027-02-02', 'Received and placed on file.', NULL),
  (20, 22, 'SB', 1000, 1, 'S', '2027-03-05', 'Passed Third Reading.', NULL),
  (21, 23, 'HB', 900, 1, 'H', '2027-03-06', 'Passed Third Reading.', NULL),
  (22, 6, 'SB', 315, 1, 'S', '2027-01-25', 'Referred to ENE, WAM.', NULL),
  (23, 8, 'HR', 9, 1, 'H', '2027-03-03', 'Offered.', NULL),
  (24, 10, 'SR', 11, 1, 'S', '2027-03-04', 'Offered.', NULL),
  (25, 12, 'HCR', 6, 1, 'H', '2027-03-20', 'Disagree with Senate amendments.', NULL),
  (26, 14, 'SCR', 8, 1, 'S', '2027-03-21', 'Disagree with House amendments.', NULL),
  (27, 17, 'GM', 503, 1, 'D', '2027-02-03', 'Received from the Governor.', NULL),
  (28, 18, 'JC', 1, 1, 'D', '2027-01-15', 'Received from the Judiciary.', NULL),
  (29, 19, 'MC', 2, 1, 'D', '2027-01-16', 'Received from the Mayor.', NULL),
  (30, 20, 'DC', 3, 1, 'D', '2027-01-17', 'Received from the Department of Health.', NULL),
  (31, 21, 'HB', 800, 1, 'H', '2027-01-26', 'Introduced and Pass First Reading.', NULL);

INSERT INTO table_act VALUES
  (1, 1, 'Act001_.pdf'), (4, 2, 'Act002_.pdf'), (2, 3, 'Act003_.pdf'), (5, 4, 'Act004_.pdf'), (3, NULL, NULL);

INSERT INTO table_deadlines (p_key, first_crossover, second_crossover, final_reading, disagree) VALUES
  (1, 1, 1, 1, 0), (2, 1, 0, 1, 1), (3, 1, 1, 0, 0), (4, 1, 1, 1, 0), (5, 1, 0, 1, 1), (6, 0, 0, 0, 1),
  (7, 0, 0, 1, 0), (9, 0, 0, 1, 0), (11, 0, 0, 1, 0), (12, 0, 0, 0, 1), (13, 0, 0, 1, 0), (14, 0, 0, 0, 1),
  (15, 1, 0, 0, 0);

INSERT INTO table_commrpt VALUES
  (1, 1, 101, 'H', 0, 1, 0, 0), (2, 2, 102, 'H', 0, 1, 0, 0), (3, 7, 103, 'H', 0, 0, 0, 0),
  (4, 8, 20015, 'H', 0, 1, 0, 0), (5, 4, 201, 'S', 0, 0, 1, 0), (6, 5, 202, 'S', 0, 0, 1, 0),
  (7, 15, 203, 'S', 0, 0, 0, 0), (8, 13, 20004, 'S', 0, 0, 0, 0),
  (9, 1, 1, 'H', 1, 0, 0, 1), (10, 4, 2, 'H', 1, 0, 0, 1), (11, 5, 3, 'S', 1, 0, 0, 1);

INSERT INTO table_dailydocuments VALUES
  (1, '2027-01-20 09:00', 'Bills', 'HB12', 'RELATING TO TAXATION.', 'HB12_HD1_.htm', 'HB12_HD1_.pdf', 'HSCR101', 'HSCR101_.htm', 'HSCR101_.pdf'),
  (2, '2027-01-20 09:30', 'Bills', 'SB7', 'RELATING TO WATER.', 'SB7_SD1_.htm', 'SB7_SD1_.pdf', 'HFA SSCR201', 'SB7_HFA_.htm', 'SB7_HFA_.pdf'),
  (3, '2027-01-20 10:00', 'Resolutions', 'HR3', 'URGING THE PROTECTION OF CORAL REEFS.', 'HR3_.htm', 'HR3_.pdf', NULL, NULL, NULL),
  (4, '2027-01-20 11:00', 'Other', NULL, 'Order of the Day', NULL, NULL, NULL, NULL, NULL),
  (5, '2027-01-21 09:00', 'Bills', 'HB45', 'RELATING TO EDUCATION.', 'HB45_.htm', 'HB45_.pdf', NULL, NULL, NULL);

-- Hearing dates follow the clock, so today's, future and past notices stay so.
INSERT INTO table_hearingnotice (notice_key, timedate, room, filename, conf, interim, committees) VALUES
  (1, current_date + time '10:00', '325', 'HEARING_FIN_TODAY.HTM', 0, 0, 'FIN'),
  (2, current_date + 7 + time '14:00', '016', 'HEARING_JUD_NEXT.HTM', 0, 0, 'JUD'),
  (3, current_date - 7 + time '09:00', '309', 'HEARING_EDN_PAST.HTM', 0, 0, 'EDN'),
  (4, current_date + 2 + time '15:30', '224', 'CONF_HB12.HTM', 1, 0, 'CONF'),
  (5, current_date + 30 + time '10:00', '229', 'INTERIM_WTL_0810.HTM', 0, 1, 'WTL'),
  (6, current_date + 40 + time '13:30', '229', 'interim_agr_0915.htm', 0, 1, 'AGR');

INSERT INTO table_hearingitems (hearitem_key, notice_key, p_key, comm, deleted, hse_drafthear, sen_drafthear, conf_drafthear) VALUES
  (1, 1, 1, 'FIN', 0, 1, 0, 0), (2, 1, 2, 'FIN/JUD', 0, 1, 0, 0), (3, 1, 21, 'FIN', 1, 0, 0, 0),
  (4, 2, 4, 'JUD', 0, 0, 1, 0), (5, 2, 5, 'JUD/WAM', 0, 0, 1, 0),
  (6, 3, 2, 'EDN', 0, 0, 0, 0), (7, 3, 3, 'EDN', 0, 0, 0, 0),
  (8, 4, 1, 'CONF', 0, 1, 1, 1), (9, 4, 4, 'CONF', 0, 1, 2, 1);

INSERT INTO table_confcomm VALUES
  (1, 1, 1), (1, 3, 0), (1, 2, 1), (4, 4, 1), (4, 5, 1);

INSERT INTO table_referral VALUES
  (1, 'FIN', 1, 0), (1, 'WAM', 0, 1), (4, 'WTL, FIN', 1, 0), (4, 'WAM', 0, 1), (2, 'EDN', 1, 0);
