CREATE TABLE IF NOT EXISTS @table (
  auth_index VARCHAR(50) NOT NULL DEFAULT '',
  auth_user VARCHAR(50) NOT NULL DEFAULT '',
  auth_procode VARCHAR(50) NOT NULL DEFAULT '',
  auth_promyung VARCHAR(100) NOT NULL DEFAULT '',
  auth_proseq INT NOT NULL DEFAULT 0,
  auth_auth VARCHAR(10) NOT NULL DEFAULT '',
  auth_select VARCHAR(10) NOT NULL DEFAULT '',
  auth_insert VARCHAR(10) NOT NULL DEFAULT '',
  auth_update VARCHAR(10) NOT NULL DEFAULT '',
  auth_delete VARCHAR(10) NOT NULL DEFAULT '',
  auth_print VARCHAR(10) NOT NULL DEFAULT '',
  auth_etc1 VARCHAR(255) NOT NULL DEFAULT '',
  auth_etc2 VARCHAR(255) NOT NULL DEFAULT '',
  auth_etc3 VARCHAR(255) NOT NULL DEFAULT '',
  PRIMARY KEY (auth_user, auth_procode)
) DEFAULT CHARSET=utf8mb4;
