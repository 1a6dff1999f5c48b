CREATE TABLE IF NOT EXISTS outlets (
    ou_code varchar(20) PRIMARY KEY,
    ou_desc varchar(100) NOT NULL,
    mh_code varchar(20) NOT NULL
);

CREATE TABLE IF NOT EXISTS items (
    it_code varchar(20) PRIMARY KEY,
    it_desc varchar(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS outlet_issue_limits (
    mh_code varchar(20) NOT NULL,
    it_code varchar(20) NOT NULL REFERENCES items (it_code),
    ou_code varchar(20) NOT NULL REFERENCES outlets (ou_code),
    oln_year date NOT NULL,
    oln_jan integer NOT NULL,
    oln_feb integer NOT NULL,
    oln_mar integer NOT NULL,
    oln_apr integer NOT NULL,
    oln_may integer NOT NULL,
    oln_jun integer NOT NULL,
    oln_jul integer NOT NULL,
    oln_aug integer NOT NULL,
    oln_sep integer NOT NULL,
    oln_oct integer NOT NULL,
    oln_nov integer NOT NULL,
    oln_dec integer NOT NULL,
    PRIMARY KEY (mh_code, it_code, ou_code)
);
