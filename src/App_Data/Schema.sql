-- The issues sent to the outlets and their item lines; another part of the hospital system makes them.
CREATE TABLE IF NOT EXISTS issue_mast (
    sislno serial PRIMARY KEY,
    issueno varchar(20) NOT NULL,
    issuedate date NOT NULL DEFAULT CURRENT_DATE,
    oucode varchar(10) NOT NULL,
    marked boolean NOT NULL DEFAULT FALSE
);
CREATE TABLE IF NOT EXISTS issue_detl (
    sislno integer NOT NULL REFERENCES issue_mast,
    item varchar(100) NOT NULL,
    qty numeric(10, 2) NOT NULL
);
