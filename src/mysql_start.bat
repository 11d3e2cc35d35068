mysqld --defaults-file=my.ini
