-- The Reports database on PostgreSQL, standing in for the program's SQL Server database.
-- Names are those the code uses (PostgreSQL folds them to lower case); text columns are citext,
-- since SQL Server compares text case-insensitively; flags are 0/1 integers.
CREATE EXTENSION IF NOT EXISTS citext;
CREATE SCHEMA IF NOT EXISTS dbo;

-- SQL Server's built-ins that the statements call
CREATE FUNCTION getdate() RETURNS timestamp LANGUAGE sql STABLE AS $$ SELECT localtimestamp $$;

CREATE FUNCTION datediff(unit text, startdate timestamp, enddate timestamp) RETURNS integer
LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE lower(unit)
    WHEN 'year' THEN extract(year FROM enddate)::int - extract(year FROM startdate)::int
    WHEN 'month' THEN (extract(year FROM enddate)::int - extract(year FROM startdate)::int) * 12
                      + extract(month FROM enddate)::int - extract(month FROM startdate)::int
    WHEN 'day' THEN enddate::date - startdate::date
    WHEN 'hour' THEN ((enddate::date - startdate::date) * 24
                      + extract(hour FROM enddate)::int - extract(hour FROM startdate)::int)
    WHEN 'minute' THEN ((enddate::date - startdate::date) * 24
                      + extract(hour FROM enddate)::int - extract(hour FROM startdate)::int) * 60
                      + extract(minute FROM enddate)::int - extract(minute FROM startdate)::int
  END
$$;

CREATE TABLE table_legislators (
  leg_key integer PRIMARY KEY,
  distinct_name citext NOT NULL,
  chamber citext NOT NULL            -- H or S
);

CREATE TABLE table_package (
  package_key integer PRIMARY KEY,
  package_acro citext,
  package_name citext
);

CREATE TABLE table_measure (
  p_key integer PRIMARY KEY,
  type citext NOT NULL,              -- SB HB SR HR SCR HCR GM JC MC DC
  number integer NOT NULL,
  measure_title citext,
  report_title citext,
  description citext,
  draft_hse integer NOT NULL DEFAULT 0,
  draft_sen integer NOT NULL DEFAULT 0,
  draft_conf integer NOT NULL DEFAULT 0,
  qual_conam integer NOT NULL DEFAULT 0,
  qual_approp integer NOT NULL DEFAULT 0,
  qual_genfund integer NOT NULL DEFAULT 0,
  qual_splfund integer NOT NULL DEFAULT 0,
  qual_revfund integer NOT NULL DEFAULT 0,
  qual_genbond integer NOT NULL DEFAULT 0,
  qual_splbond integer NOT NULL DEFAULT 0,
  html_filename citext,
  pdf_filename citext,
  doc_filename citext,
  gm_filename citext,                -- the governor's message on the measure (a veto)
  gm_type integer,                   -- communications: 1 nomination, 2 report to the legislature
  adv_cons integer NOT NULL DEFAULT 0,   -- 1: goes to the Senate for advice and consent
  active integer NOT NULL DEFAULT 1,     -- 0: no longer moving this session
  carryover integer NOT NULL DEFAULT 0,  -- 1: carried over from the previous session
  package_acro citext,
  UNIQUE (type, number)
);

CREATE TABLE table_introducer (
  p_key integer NOT NULL REFERENCES table_measure,
  leg_key integer NOT NULL REFERENCES table_legislators,
  sortorder integer NOT NULL
);

CREATE TABLE table_status (
  status_key integer PRIMARY KEY,
  p_key integer NOT NULL REFERENCES table_measure,
  type citext NOT NULL,
  number integer NOT NULL,
  sortorder integer NOT NULL,
  chamber citext NOT NULL,           -- H, S or D (desk)
  status_date timestamp NOT NULL,
  status citext NOT NULL,
  code integer                       -- 2959 intent to veto, 2963 veto overridden, 2965 law without signature
);

CREATE TABLE table_act (
  p_key integer NOT NULL REFERENCES table_measure,
  act_no integer,
  relevant_pdf citext
);

CREATE TABLE table_deadlines (
  p_key integer NOT NULL REFERENCES table_measure,
  first_crossover integer NOT NULL DEFAULT 0,
  second_crossover integer NOT NULL DEFAULT 0,
  final_reading integer NOT NULL DEFAULT 0,
  disagree integer NOT NULL DEFAULT 0    -- the originating chamber disagreed to the other's draft
);

CREATE TABLE table_commrpt (
  commrpt_key integer PRIMARY KEY,
  p_key integer NOT NULL REFERENCES table_measure,
  rpt_no integer NOT NULL,
  by_chamber citext NOT NULL,        -- H or S
  confrpt integer NOT NULL DEFAULT 0,
  hse_draftcomm integer NOT NULL DEFAULT 0,
  sen_draftcomm integer NOT NULL DEFAULT 0,
  conf_draftcomm integer NOT NULL DEFAULT 0
);

CREATE TABLE table_dailydocuments (
  dailydocs_key integer PRIMARY KEY,
  doc_date timestamp NOT NULL,
  category citext NOT NULL,          -- Bills, Resolutions or Other
  measure citext,
  doc_title citext,
  measure_filename citext,
  measure_pdf_filename citext,
  commrpt_num citext,
  commrpt_filename citext,
  commrpt_pdf_filename citext
);

CREATE TABLE table_hearingnotice (
  notice_key integer PRIMARY KEY,
  timedate timestamp NOT NULL,
  room citext,
  filename citext,
  conf integer NOT NULL DEFAULT 0,
  interim integer NOT NULL DEFAULT 0,
  committees citext
);

CREATE TABLE table_hearingitems (
  hearitem_key integer PRIMARY KEY,
  notice_key integer NOT NULL REFERENCES table_hearingnotice,
  p_key integer NOT NULL REFERENCES table_measure,
  comm citext,
  deleted integer NOT NULL DEFAULT 0,
  hse_drafthear integer NOT NULL DEFAULT 0,
  sen_drafthear integer NOT NULL DEFAULT 0,
  conf_drafthear integer NOT NULL DEFAULT 0
);

CREATE TABLE table_confcomm (
  p_key integer NOT NULL REFERENCES table_measure,
  leg_key integer NOT NULL REFERENCES table_legislators,
  chair_member integer NOT NULL DEFAULT 0
);

CREATE TABLE table_referral (
  p_key integer NOT NULL REFERENCES table_measure,
  ref citext NOT NULL,
  latest_href integer NOT NULL DEFAULT 0,
  latest_sref integer NOT NULL DEFAULT 0
);

-- Functions the statements call as dbo.x

-- A measure's name with its drafts, e.g. HB12 HD1 SD2 CD1
CREATE FUNCTION dbo.full_filename(number integer, draft_sen integer, draft_hse integer, draft_conf integer, type citext)
RETURNS citext LANGUAGE sql IMMUTABLE AS $$
  SELECT (upper(type::text) || number
    || CASE WHEN draft_hse > 0 THEN ' HD' || draft_hse ELSE '' END
    || CASE WHEN draft_sen > 0 THEN ' SD' || draft_sen ELSE '' END
    || CASE WHEN draft_conf > 0 THEN ' CD' || draft_conf ELSE '' END)::citext
$$;

CREATE FUNCTION dbo.udf_MeasureWithQualifier(conam integer, approp integer, genfund integer, splfund integer,
  revfund integer, genbond integer, splbond integer)
RETURNS citext LANGUAGE sql IMMUTABLE AS $$
  SELECT concat_ws(' ',
    CASE WHEN conam = 1 THEN '(CONAM)' END, CASE WHEN approp = 1 THEN '(APPROP)' END,
    CASE WHEN genfund = 1 THEN '(GENFUND)' END, CASE WHEN splfund = 1 THEN '(SPLFUND)' END,
    CASE WHEN revfund = 1 THEN '(REVFUND)' END, CASE WHEN genbond = 1 THEN '(GENBOND)' END,
    CASE WHEN splbond = 1 THEN '(SPLBOND)' END)::citext
$$;

-- The introducers of a measure as one text, in order
CREATE FUNCTION dbo.introstring(pkey integer) RETURNS citext LANGUAGE sql STABLE AS $$
  SELECT string_agg(l.distinct_name::text, ', ' ORDER BY i.sortorder)::citext
  FROM table_introducer i JOIN table_legislators l ON l.leg_key = i.leg_key WHERE i.p_key = pkey
$$;

-- A standing committee report's file name, e.g. HSCR101_.htm
CREATE FUNCTION dbo.stdcomm_filename(commrpt_key integer) RETURNS citext LANGUAGE sql STABLE AS $$
  SELECT (upper(c.by_chamber::text) || 'SCR' || c.rpt_no || '_.htm')::citext
  FROM table_commrpt c WHERE c.commrpt_key = stdcomm_filename.commrpt_key
$$;

CREATE FUNCTION dbo.udf_ConfereesHouse(pkey integer) RETURNS citext LANGUAGE sql STABLE AS $$
  SELECT string_agg(l.distinct_name::text, ', ' ORDER BY c.chair_member DESC, l.distinct_name)::citext
  FROM table_confcomm c JOIN table_legislators l ON l.leg_key = c.leg_key WHERE c.p_key = pkey AND l.chamber = 'H'
$$;

CREATE FUNCTION dbo.udf_ConfereesSenate(pkey integer) RETURNS citext LANGUAGE sql STABLE AS $$
  SELECT string_agg(l.distinct_name::text, ', ' ORDER BY c.chair_member DESC, l.distinct_name)::citext
  FROM table_confcomm c JOIN table_legislators l ON l.leg_key = c.leg_key WHERE c.p_key = pkey AND l.chamber = 'S'
$$;

CREATE FUNCTION dbo.udf_LatestHRef(pkey integer) RETURNS citext LANGUAGE sql STABLE AS $$
  SELECT string_agg(ref::text, ', ')::citext FROM table_referral WHERE p_key = pkey AND latest_href = 1
$$;

CREATE FUNCTION dbo.udf_LatestSRef(pkey integer) RETURNS citext LANGUAGE sql STABLE AS $$
  SELECT string_agg(ref::text, ', ')::citext FROM table_referral WHERE p_key = pkey AND latest_sref = 1
$$;

-- Every measure with its full name, qualifiers and latest status (chamber, date, text)
CREATE VIEW vw_measure AS
  SELECT m.*,
    dbo.full_filename(m.number, m.draft_sen, m.draft_hse, m.draft_conf, m.type) AS full_filename,
    dbo.udf_MeasureWithQualifier(m.qual_conam, m.qual_approp, m.qual_genfund, m.qual_splfund,
      m.qual_revfund, m.qual_genbond, m.qual_splbond) AS qualifier_string,
    s.chamber AS status_chamber, s.status_date, s.status
  FROM table_measure m
  LEFT JOIN LATERAL (SELECT chamber, status_date, status FROM table_status t
                     WHERE t.p_key = m.p_key ORDER BY t.sortorder DESC LIMIT 1) s ON true;

-- The measures still active this session
CREATE VIEW vw_activemeasure AS SELECT * FROM vw_measure WHERE active = 1;

-- Measures (not resolutions) that passed final reading
CREATE VIEW vw_rptfnldecking05 AS SELECT * FROM vw_measure
  WHERE type NOT IN ('SR', 'HR', 'SCR', 'HCR') AND p_key IN (SELECT p_key FROM table_deadlines WHERE final_reading = 1);

-- Resolutions adopted
CREATE VIEW vw_rptfnldecking07 AS SELECT * FROM vw_measure
  WHERE type IN ('SR', 'HR', 'SCR', 'HCR') AND p_key IN (SELECT p_key FROM table_deadlines WHERE final_reading = 1);

-- Vetoes overridden
CREATE VIEW vw_rptoverride AS SELECT * FROM vw_measure
  WHERE p_key IN (SELECT p_key FROM table_status WHERE code = 2963);

-- Constitutional amendments
CREATE VIEW vw_rptconam AS SELECT * FROM vw_measure WHERE qual_conam = 1;

-- Measures that passed first crossover, all and still active
CREATE VIEW vw_rpt1stcrossover01 AS SELECT * FROM vw_measure
  WHERE p_key IN (SELECT p_key FROM table_deadlines WHERE first_crossover = 1);
CREATE VIEW vw_rpt1stcrossover01active AS SELECT * FROM vw_activemeasure
  WHERE p_key IN (SELECT p_key FROM table_deadlines WHERE first_crossover = 1);

-- House (Senate) measures whose other chamber's draft the House (Senate) disagreed to
CREATE VIEW vw_webhdisag AS SELECT * FROM vw_measure
  WHERE type IN ('HB', 'HR', 'HCR') AND p_key IN (SELECT p_key FROM table_deadlines WHERE disagree = 1);
CREATE VIEW vw_webhdisagactive AS SELECT * FROM vw_webhdisag WHERE active = 1;
CREATE VIEW vw_websdisag AS SELECT * FROM vw_measure
  WHERE type IN ('SB', 'SR', 'SCR') AND p_key IN (SELECT p_key FROM table_deadlines WHERE disagree = 1);
CREATE VIEW vw_websdisagactive AS SELECT * FROM vw_websdisag WHERE active = 1;

-- Communications that go to the Senate for advice and consent
CREATE VIEW vw_advcons AS SELECT * FROM vw_measure WHERE adv_cons = 1;

-- The measures of one package (called as a stored procedure)
CREATE FUNCTION sp_RptPackage(package_acro citext) RETURNS SETOF vw_measure LANGUAGE sql STABLE AS $$
  SELECT * FROM vw_measure m WHERE m.package_acro = sp_RptPackage.package_acro ORDER BY m.type, m.number
$$;
