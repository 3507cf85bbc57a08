-- Baujahr und Aufbau der Fenster, je RKV-Id eines Fensters ein Eintrag.
CREATE TABLE T_EKZ_FENSTERZUSATZ (
    RKV_ID VARCHAR(50) NOT NULL PRIMARY KEY,
    BAUJAHR INT NULL,
    AUFBAU VARCHAR(255) NULL
);
