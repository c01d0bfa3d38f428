-- The login the Studio uses for the server database; the installer replaces $DatabaseName, $UserName and $Password.
CREATE USER IF NOT EXISTS '$UserName'@'127.0.0.1' IDENTIFIED BY '$Password';
GRANT ALL ON [$DatabaseName].* TO '$UserName'@'127.0.0.1';
