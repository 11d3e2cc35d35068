UPDATE mysql.global_priv SET priv = JSON_SET(priv, '$.plugin', 'mysql_native_password', '$.authentication_string', PASSWORD('YOUR_PASSWORD')) WHERE User = 'root' AND Host = 'localhost';
