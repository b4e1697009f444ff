CREATE TABLE IF NOT EXISTS patient (
    hocode varchar(10) NOT NULL,
    pt_no varchar(20) NOT NULL,
    ptc_servno varchar(30) NOT NULL,
    ptd_date date NOT NULL,
    ptphoto varchar(200) NOT NULL DEFAULT '',
    sac_alias varchar(10) NOT NULL,
    ptc_ptname varchar(100) NOT NULL,
    sex varchar(10) NOT NULL,
    PRIMARY KEY (hocode, pt_no)
);
