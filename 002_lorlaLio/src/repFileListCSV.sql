-- The import window's database: the tables and columns its SQL names, in types that SQLite,
-- MariaDB and SQL Server all take. Dates are kept as the program writes them: yyyy/MM/dd[ HH:mm:ss].
CREATE TABLE T_FILELIST (
  コンピュータ名 NVARCHAR(255),
  ドライブ名 NVARCHAR(255),
  ファイルフル NVARCHAR(1000),
  ファイル名 NVARCHAR(255),
  フォルダ名 NVARCHAR(1000),
  フォルダ名_ルート NVARCHAR(1000),
  拡張子 NVARCHAR(255),
  ファイルサイズ BIGINT,
  作成日 NVARCHAR(19),
  変更日 NVARCHAR(19),
  アクセス日 NVARCHAR(19),
  ファイル属性 NVARCHAR(50),
  読み取り専用 NVARCHAR(5),
  ファイル日付最新 NVARCHAR(19),
  ファイル日付最新年 INTEGER,
  取込ファイル名 NVARCHAR(255)
);

CREATE TABLE T_FOLDER (
  調査日 NVARCHAR(19),
  コンピュータ名 NVARCHAR(255),
  ドライブ名 NVARCHAR(255),
  フォルダ名 NVARCHAR(1000),
  ファイル数 BIGINT,
  ファイルサイズ計 BIGINT,
  トップフォルダフラグ INTEGER,
  調査日時 NVARCHAR(19)
);

CREATE TABLE LOG_FILELIST (
  AUTO_ID INTEGER PRIMARY KEY,
  コンピュータ名 NVARCHAR(255),
  取込ファイル名 NVARCHAR(1000),
  ファイル数 BIGINT,
  処理時間 BIGINT,
  作成日 NVARCHAR(19),
  エラーメッセージ NVARCHAR(1000),
  ファイルサイズ BIGINT
);

CREATE TABLE WK_M_EXTEND (
  拡張子 NVARCHAR(255)
);

CREATE TABLE M_EXTEND (
  拡張子 NVARCHAR(255),
  分類名 NVARCHAR(255)
);

CREATE TABLE INI_EXTEND (
  拡張子 NVARCHAR(255),
  分類名 NVARCHAR(255)
);

INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('txt', 'テキスト');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('csv', 'テキスト');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('log', 'テキスト');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('doc', 'Word');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('docx', 'Word');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('xls', 'Excel');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('xlsx', 'Excel');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('ppt', 'PowerPoint');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('pptx', 'PowerPoint');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('pdf', 'PDF');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('jpg', '画像');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('png', '画像');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('exe', 'プログラム');
INSERT INTO INI_EXTEND (拡張子, 分類名) VALUES ('zip', '圧縮');
