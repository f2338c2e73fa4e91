CREATE TABLE tbl_scripts (
    script_name VARCHAR(255) NOT NULL,
    step INTEGER NOT NULL,
    command VARCHAR(255),
    script TEXT
);
