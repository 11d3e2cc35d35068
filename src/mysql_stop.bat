mysqladmin --protocol=tcp -h localhost -P 3306 -u root -pYOUR_PASSWORD shutdown
