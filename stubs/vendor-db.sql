-- Stand-in for the vendor's licence and PCI-id database, served by MariaDB to stubs/MySqlLib3.
-- A licence server stand-in always refuses: EASYMIG_LIZENZIERUNG and EASYMIG_REFERENZ stay empty.
CREATE DATABASE IF NOT EXISTS dphwmig;
CREATE USER IF NOT EXISTS 'dphwmig'@'localhost' IDENTIFIED BY 'dphwmig';
CREATE USER IF NOT EXISTS 'dphwmig'@'127.0.0.1' IDENTIFIED BY 'dphwmig';
GRANT ALL PRIVILEGES ON dphwmig.* TO 'dphwmig'@'localhost';
GRANT ALL PRIVILEGES ON dphwmig.* TO 'dphwmig'@'127.0.0.1';
USE dphwmig;

CREATE TABLE IF NOT EXISTS EASYMIG_LIZENZIERUNG (
  GUI VARCHAR(255) NOT NULL PRIMARY KEY,
  TX VARCHAR(255),
  `TIMESTAMP` DATETIME
);

CREATE TABLE IF NOT EXISTS EASYMIG_REFERENZ (
  REF VARCHAR(255) NOT NULL PRIMARY KEY,
  TX VARCHAR(255),
  ALIVE TINYINT
);

CREATE TABLE IF NOT EXISTS EASYMIG_TEST (
  GUI VARCHAR(255)
);

-- Supported ids as the program compares them: lower case, '#' for '\'.
CREATE TABLE IF NOT EXISTS EASYMIG_PCIENUM (
  DRIVER VARCHAR(32) NOT NULL,
  VENDEV VARCHAR(128) NOT NULL PRIMARY KEY
);

REPLACE INTO EASYMIG_PCIENUM (DRIVER, VENDEV) VALUES
  ('iastor', 'pci#ven_8086&dev_2922&cc_0106'),
  ('iastor', 'pci#ven_8086&dev_3a22&cc_0106'),
  ('iastor', 'pci#ven_8086&dev_1c02&cc_0106'),
  ('intelide', 'pci#ven_8086&dev_24cb'),
  ('intelide', 'pci#ven_8086&dev_27df'),
  ('pciide', 'pci#ven_1106&dev_0571'),
  ('pciide', 'pci#ven_1002&dev_439c'),
  ('mvs91xx', 'pci#ven_1b4b&dev_9123'),
  ('mvs91xx', 'pci#ven_1b4b&dev_9128'),
  ('viamraid', 'pci#ven_1106&dev_3249'),
  ('viamraid', 'pci#ven_1106&dev_3349'),
  ('ahcix', 'pci#ven_1002&dev_4393'),
  ('ahcix', 'pci#ven_1022&dev_7803'),
  ('amd_sata', 'pci#ven_1022&dev_7801'),
  ('amd_sata', 'pci#ven_1002&dev_4391');
