-- SQLite schema of the tables the DAOs read and write.
-- app_setting is made by AppSettingDao.createTableAppSetting.
create table if not exists tblsite (
  `id` integer primary key,
  `name` varchar(255),
  `dateCreation` datetime,
  `dateModification` datetime
);
create table if not exists tblsiteitem (
  `id` integer primary key,
  `siteId` integer not null,
  `key` varchar(255) not null,
  `text` text,
  `dateCreation` datetime,
  `dateModification` datetime,
  unique (`siteId`, `key`)
);
create table if not exists app_version (
  id integer primary key,
  application_name varchar(45),
  db_version_id float,
  name varchar(45),
  md5 varchar(45),
  path_release varchar(255),
  path_dev varchar(255),
  hidden boolean,
  order_no integer default 0
);
create table if not exists app_ban (
  id integer primary key,
  username varchar(45),
  ip_address varchar(45),
  message varchar(255),
  expired_date datetime
);
create table if not exists app_log (
  id integer primary key,
  application_name varchar(45),
  name varchar(255),
  description text,
  log_type varchar(45),
  user_agent varchar(255),
  user_ip varchar(45),
  user_hostname varchar(255),
  created_date datetime
);
