mysqldump --protocol=tcp -h localhost -P 3306 -u root -pYOUR_PASSWORD --flush-logs intrasell_daten_2 | mysql -h talsavik.net -P 3307 -u %USERNAME% -p%PASSWORD% intrasell_daten_%USERNAME%
