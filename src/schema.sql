-- 選挙データベース（SQL Server のテーブル）: 設定・執行日・選挙人台帳・選挙人異動情報
CREATE TABLE sencom (
    c_id   varchar(2),
    c_key  varchar(2),
    c_data varchar(50),
    PRIMARY KEY (c_id, c_key)
);
INSERT INTO sencom VALUES ('80', '3', '3+2+4+3');   -- 投票区コード+?+頁番号+行番号 の桁数
INSERT INTO sencom VALUES ('35', '1', '10');        -- 個人番号 の桁数

CREATE TABLE 選挙情報 (
    執行日 date PRIMARY KEY
);
INSERT INTO 選挙情報 VALUES ('2027-07-25');

CREATE TABLE 選挙人台帳 (
    個人番号           bigint,
    名簿区分           varchar(1),
    執行日             date,
    投票区コード       varchar(3),
    頁番号             integer,
    行番号             integer,
    性別               varchar(1),
    バーコード         varchar(11),
    氏名               varchar(30),
    カナ氏名           varchar(30),
    生年月日           varchar(8),
    住所               varchar(60),
    国籍区分           varchar(1),
    選挙人属性         varchar(1),
    特定外字フラグ     varchar(1),
    異動先自治体コード varchar(6),
    異動先住所１       varchar(30),
    異動先住所２       varchar(30),
    修正日             date,
    UpdateTime         timestamp,
    UpdateUser         varchar(20),
    PRIMARY KEY (個人番号, 名簿区分, 執行日)
);

CREATE TABLE 選挙人異動情報 (
    個人番号       bigint,
    名簿区分       varchar(1),
    執行日         date,
    一連番号       integer,
    異動事由コード integer,
    異動区分       integer,
    異動日         varchar(8),
    異動処理日     timestamp,
    特定外字フラグ integer,
    UpdateTime     timestamp,
    UpdateUser     varchar(20)
);
