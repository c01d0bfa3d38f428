-- Creates the server database; the installer (VeltaLiaDatabaseInstaller) replaces $DatabaseName, and .ci/mariadb does the same.
CREATE DATABASE IF NOT EXISTS [$DatabaseName];
