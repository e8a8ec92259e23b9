-- Stands in for the vendor's server (SQL Server): the tables the code's SQL names, on MariaDB,
-- which reads that SQL once sql_mode is MSSQL.
DROP DATABASE IF EXISTS lawyer;
CREATE DATABASE lawyer CHARACTER SET utf8mb4;
USE lawyer;
CREATE TABLE reguser (_Identify INT INVISIBLE AUTO_INCREMENT PRIMARY KEY, username VARCHAR(100), pwd VARCHAR(200), email VARCHAR(200), lvsuo VARCHAR(200), regtime DATETIME, cid VARCHAR(100), tjr VARCHAR(100));
CREATE TABLE lszl (_Identify INT INVISIBLE AUTO_INCREMENT PRIMARY KEY, titile VARCHAR(200), content TEXT, hlink VARCHAR(500));
CREATE TABLE jsjs (_Identify INT INVISIBLE AUTO_INCREMENT PRIMARY KEY, province VARCHAR(50), city VARCHAR(50), year VARCHAR(20), qgczsr DOUBLE, qgncsr DOUBLE, ddczsr DOUBLE, ddncsr DOUBLE, ddpjgz DOUBLE, czxfzc DOUBLE, ncxfzc DOUBLE, uptime DATETIME, username VARCHAR(100));
CREATE TABLE cases (_Identify INT INVISIBLE AUTO_INCREMENT PRIMARY KEY, email VARCHAR(200), caseid INT, casename VARCHAR(200), ktsj DATETIME, pjsd DATETIME, cdsd DATETIME, casetype VARCHAR(50));
CREATE TABLE casework (_Identify INT INVISIBLE AUTO_INCREMENT PRIMARY KEY, email VARCHAR(200), caseid INT, casename VARCHAR(200), workid INT, workname VARCHAR(200), jhsj DATETIME);
CREATE TABLE info (_Identify INT INVISIBLE AUTO_INCREMENT PRIMARY KEY, info TEXT);
INSERT INTO info (info) VALUES ('');
CREATE FUNCTION getdate() RETURNS DATETIME RETURN NOW();
CREATE OR REPLACE USER 'law'@'%' IDENTIFIED BY 'DB_PASSWORD';
CREATE OR REPLACE USER 'sa'@'%' IDENTIFIED BY 'SA_PASSWORD';
GRANT ALL ON lawyer.* TO 'law'@'%';
GRANT ALL ON lawyer.* TO 'sa'@'%';
