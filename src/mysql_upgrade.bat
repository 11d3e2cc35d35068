mysql_install_db --defaults-file=my.ini --extra-file=mysql_upgrade.sql
