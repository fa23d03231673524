-- Schema of the Antenatal Course page; loading it again changes nothing
CREATE TABLE IF NOT EXISTS op_consult (
    opn_key     serial PRIMARY KEY,
    visit_slno  text NOT NULL,
    pt_no       text NOT NULL,
    doctor_code text NOT NULL,
    user_code   text,
    visit_date  date
);

CREATE TABLE IF NOT EXISTS antenatal_notes (
    ann_opnkey      integer PRIMARY KEY REFERENCES op_consult (opn_key),
    gravida         text,
    para            text,
    tot_live_birth  integer,
    tot_abortion    integer,
    tot_ectopic     integer,
    tot_stillbirth  integer,
    ann_startopnkey integer,
    edd             date
);

CREATE TABLE IF NOT EXISTS antenatal_course (
    ac_opnkey       integer NOT NULL REFERENCES op_consult (opn_key),
    ac_slno         integer NOT NULL,
    ac_date         date,
    ac_gestage      text,
    ac_gestageu     text,
    ac_fundalht     text,
    ac_bp           text,
    ac_urinesug     text,
    ac_hb           text,
    ac_presentn     text,
    ac_fh           text,
    acc_liquorstate text,
    ac_odemaft      text,
    and_retvisit    date,
    ac_sign         text,
    ac_hrisk        text,
    ac_weight       numeric,
    ac_comm         text,
    PRIMARY KEY (ac_opnkey, ac_slno)
);
