-- マスター (common/Masters/ と src の SQL が読む列)
-- 商品 (店舗ロック時は TENPO 0 の行)
CREATE TABLE SYOHN (
  KAISYA   integer NOT NULL,
  TENPO    integer NOT NULL,
  CD       bigint  NOT NULL,
  NM       varchar(60) NOT NULL DEFAULT '',
  KAKERITU numeric(13,2) NOT NULL DEFAULT 0,
  DELDATE  integer NOT NULL DEFAULT 0,
  ITAK     integer NOT NULL DEFAULT 0,
  SIIRE    integer NOT NULL DEFAULT 0,
  SETKUB   integer NOT NULL DEFAULT 0,
  BUMON    integer NOT NULL DEFAULT 0,
  SIRTAX   integer NOT NULL DEFAULT 0,
  MAKER    integer NOT NULL DEFAULT 0,
  KIKAKCD6 integer NOT NULL DEFAULT 0,
  DKIN     numeric(13,2) NOT NULL DEFAULT 0,
  DKINS    numeric(13,2) NOT NULL DEFAULT 0,
  UKIN     numeric(13,2) NOT NULL DEFAULT 0,
  UKINS    numeric(13,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA, TENPO, CD)
);

-- 店舗
CREATE TABLE TENPO (
  KAISYA  integer NOT NULL,
  CD      integer NOT NULL,
  NM      varchar(40) NOT NULL DEFAULT '',
  DELDATE integer NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA, CD)
);

-- 仕入先
CREATE TABLE SIIRE (
  KAISYA    integer NOT NULL,
  CD        integer NOT NULL,
  NM        varchar(40) NOT NULL DEFAULT '',
  SOUGAKU   integer NOT NULL DEFAULT 0,
  TAXKUBN   integer NOT NULL DEFAULT 0,
  TAXCOMP   integer NOT NULL DEFAULT 0,
  HAKUBN    integer NOT NULL DEFAULT 0,
  HAHOU     integer NOT NULL DEFAULT 0,
  DKEI_COMP integer NOT NULL DEFAULT 0,
  UKEI_COMP integer NOT NULL DEFAULT 0,
  CYOUAI    integer NOT NULL DEFAULT 0,
  DELDATE   integer NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA, CD)
);

-- 担当者 (PASSWORD 0 = なし)
CREATE TABLE TANTO (
  KAISYA   integer NOT NULL,
  CD       bigint  NOT NULL,
  NM       varchar(40) NOT NULL DEFAULT '',
  PASSWORD integer NOT NULL DEFAULT 0,
  LEVEL    integer NOT NULL DEFAULT 0,
  DELDATE  integer NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA, CD)
);

-- 部門
CREATE TABLE BUMON (
  KAISYA  integer NOT NULL,
  CD      integer NOT NULL,
  NM      varchar(40) NOT NULL DEFAULT '',
  SIRTAX  integer NOT NULL DEFAULT 0,
  IKUBN   integer NOT NULL DEFAULT 0,
  DELDATE integer NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA, CD)
);

-- 帳合先 (gdtbTYOUAI)
CREATE TABLE TYOUAI (
  KAISYA  integer NOT NULL,
  CD      integer NOT NULL,
  NM      varchar(40) NOT NULL DEFAULT '',
  DELDATE integer NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA, CD)
);

-- セット構成 (CD = セット JAN, JAN = 構成品)
CREATE TABLE SETMF (
  KAISYA integer NOT NULL,
  TENPO  integer NOT NULL,
  CD     bigint  NOT NULL,
  GYO    integer NOT NULL,
  JAN    bigint  NOT NULL DEFAULT 0,
  KOSU   numeric(13,2) NOT NULL DEFAULT 0,
  DKIN   numeric(13,2) NOT NULL DEFAULT 0,
  DKINS  numeric(13,2) NOT NULL DEFAULT 0,
  UKIN   numeric(13,2) NOT NULL DEFAULT 0,
  UKINS  numeric(13,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA, TENPO, CD, GYO)
);

-- 消費税率 (SDATE..EDATE の伝票日付に RATE %)
CREATE TABLE TAXMF (
  KAISYA integer NOT NULL,
  SDATE  integer NOT NULL,
  EDATE  integer NOT NULL,
  RATE   numeric(5,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA, SDATE)
);

-- システム (SIRLOCK 仕入ロック日, HASU 端数処理, SIDENGYO 仕入伝票最大行)
CREATE TABLE SYSTM (
  KAISYA   integer NOT NULL,
  SIRLOCK  integer NOT NULL DEFAULT 0,
  HASU     integer NOT NULL DEFAULT 0,
  SIDENGYO integer NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA)
);

-- その他名称・オプション (MAIN 999 = オプション)
CREATE TABLE SNAME (
  KAISYA integer NOT NULL,
  MAIN   integer NOT NULL,
  SUB    bigint  NOT NULL,
  NM     varchar(40) NOT NULL DEFAULT '',
  VALUE1 numeric(13,2) NOT NULL DEFAULT 0,
  VALUE2 numeric(13,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA, MAIN, SUB)
);

-- ＥＯＳコード → JAN
CREATE TABLE EOSCD (
  KAISYA integer NOT NULL,
  TENPO  integer NOT NULL,
  SIIRE  integer NOT NULL,
  EOSCD  bigint  NOT NULL,
  JAN    bigint  NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA, TENPO, SIIRE, EOSCD)
);
