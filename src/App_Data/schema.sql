-- The tables that the page's data classes read (PostgreSQL).
create table doctors (do_code text primary key, salalias text, doc_name text, speciality text);
create table hospitals (mhc_code text primary key, mhc_desc text);
create table ip_admissions (ip_no text primary key, pt_no text not null, do_code text references doctors,
  admission_date timestamp, mhc_code text references hospitals);
create table ip_visits (opn_key serial primary key, ip_no text references ip_admissions, pt_no text,
  do_code text references doctors, vsd_date timestamp);
create table ip_references (sl_no serial primary key, kind text, do_code text references doctors, ref_date timestamp);
create table inv_results (res_id serial primary key, pt_no text, do_code text, test_name text, status text,
  result_date date, abnormal boolean not null default false);
create table ip_vitals (vtd_id serial primary key, ip_no text, vtd_date timestamp,
  temperature numeric default 0, pulse numeric default 0, respiration numeric default 0, sbp numeric default 0,
  dbp numeric default 0, spo2 numeric default 0, pco2 numeric default 0, etco2 numeric default 0,
  hco3 numeric default 0, cvp numeric default 0, ph numeric default 0, fhs numeric default 0, rbs numeric default 0);
create table vitals_range (temp_norm_min numeric, temp_norm_max numeric, pulse_norm_min numeric, pulse_norm_max numeric,
  resp_norm_min numeric, resp_norm_max numeric, sbp_norm_min numeric, sbp_norm_max numeric,
  dbp_norm_min numeric, dbp_norm_max numeric, spo2_norm_min numeric, spo2_norm_max numeric);
create table doctor_settings (do_code text primary key, enable_text_selection boolean, show_significant_data boolean);
create table hospital_settings (enable_pacs_button boolean, pacs_link text, pacs_link_public text,
  patno_value_in_pacs boolean, pacs_link_format text, pacs_user_name text, pacs_password text, default_unit_of_temp text);
create table patno_params (opc_char text, opc_patnogenmode text, opc_first text);
create table nurse_params (outlet_code text primary key, showsignificantdata boolean);
create table user_menu_rights (ho_code text, user_code text, module text, cmenu_uniqueid text);
create table rounds_notes (ird_id serial primary key, opn_key integer references ip_visits, ip_no text, pt_no text,
  do_code text references doctors, irc_notetype text, ird_roundsdate timestamp, irc_remarks text, irc_pain text,
  irc_sleep text, irc_motion text, irc_urine text, irc_drainage text, irn_drainagevol numeric, irc_dressing text,
  irc_diet text, irn_painscore integer default 0, irc_nutrition text, irc_posted text, irc_desired text, irc_careplan text);
-- Each edit of a note keeps the version it replaced here, with when and by whom.
create table rounds_notes_log (like rounds_notes, ird_logdate timestamp, username text);
