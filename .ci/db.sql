-- Test database account on the local MariaDB; the tests point the program's database settings at it.
CREATE USER IF NOT EXISTS 'proflura_test'@'localhost' IDENTIFIED BY 'proflura_test';
GRANT ALL PRIVILEGES ON *.* TO 'proflura_test'@'localhost';
FLUSH PRIVILEGES;
