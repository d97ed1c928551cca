CREATE TABLE 診療行為 (
    患者番号 TEXT,
    病棟コード TEXT,
    診療月 TEXT,
    診療日 TEXT,
    診療区分 INTEGER,
    診療コード TEXT,
    診療行為名 TEXT,
    点数薬価 DOUBLE,
    単位 TEXT,
    数量 DOUBLE,
    回数 INTEGER
);
