-- The in-patient dashboard's tables (PostgreSQL).
CREATE TABLE IF NOT EXISTS hospital (
    mh_code varchar(20) PRIMARY KEY,
    mhc_desc varchar(100) NOT NULL,
    ho_code varchar(20) NOT NULL, -- the code the hospital belongs to, which users sign in under
    beds int NOT NULL
);
CREATE TABLE IF NOT EXISTS admission (
    mh_code varchar(20) NOT NULL REFERENCES hospital,
    category varchar(50) NOT NULL, -- the in-patient category
    admit_date date NOT NULL,
    discharge_date date -- empty while the patient is in
);
