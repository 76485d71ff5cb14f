-- Oracle stand-in: the resident registry's tables as the program's queries name them, in PostgreSQL,
-- with what PostgreSQL lacks of Oracle for them (RAWTOHEX, TO_DATE with its time; SYSDATE is
-- rewritten by the stand-in class). Address columns hold UTF-8 bytes, as Oracle RAW does.
CREATE TABLE ZT001_ATENA (
    ZT001_NO       numeric PRIMARY KEY,
    ZT001_ZTKJN_NO numeric                      -- 個人管理コード
);
CREATE TABLE ZT003_ATENA_IDO (
    ZT003_ATENA_NO         numeric,
    ZT003_KAISI_RNO        numeric,
    ZT003_RNO              numeric,
    ZT003_JKDJU_NO         varchar(2),           -- 異動事由
    ZT003_IDO_YMD          varchar(8),           -- 異動日
    ZT003_TENKK_JTITAI_CD  varchar(6),           -- 転出先自治体コード
    ZT003_TENKK_ADDR_KEN   bytea,
    ZT003_TENKK_ADDR_CITY  bytea,
    ZT003_TENKK_ADDR_MATI  bytea,
    ZT003_TENKK_ADDR_MEISYO bytea,
    ZT003_TENKK_ADDR_BANTI bytea,
    ZT003_TENKK_ADDR_KTGK  bytea,
    ZT003_NAME_KJ          varchar(40),
    ZT003_UMARE_YMD        varchar(8),
    ZT003_SEX_NO           varchar(1),
    ZT003_DEL_F            varchar(1),
    ZT003_UPDAT            timestamp
);
CREATE TABLE ZT011_JYUKI_NEW (
    ZT011_ZTKJN_NO   numeric,
    ZT011_ATENA_NO   numeric,
    ZT011_KAISI_RNO  numeric,
    ZT011_ATEIDO_RNO numeric,
    ZT011_DEL_F      varchar(1),
    ZT011_UPDAT      timestamp
);
CREATE FUNCTION rawtohex(bytea) RETURNS text AS $$ SELECT upper(encode($1, 'hex')) $$ LANGUAGE sql IMMUTABLE;
CREATE FUNCTION public.to_date(text, text) RETURNS timestamp AS $$ SELECT pg_catalog.to_timestamp($1, $2)::timestamp $$ LANGUAGE sql STABLE;
