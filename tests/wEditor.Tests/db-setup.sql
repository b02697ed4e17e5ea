-- MariaDB test account for the database helper tests (wEditor.Tests/Db*.cs): run once as root,
-- e.g. mariadb < tests/wEditor.Tests/db-setup.sql. The tests make and drop their own tables.
CREATE DATABASE IF NOT EXISTS weditor_test CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'weditor'@'localhost' IDENTIFIED BY 'weditor';
CREATE USER IF NOT EXISTS 'weditor'@'127.0.0.1' IDENTIFIED BY 'weditor';
GRANT ALL PRIVILEGES ON weditor_test.* TO 'weditor'@'localhost';
GRANT ALL PRIVILEGES ON weditor_test.* TO 'weditor'@'127.0.0.1';
FLUSH PRIVILEGES;
