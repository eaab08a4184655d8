<?php
// Part of the stand-in for the daily sales web service (see read.php): its connection to the
// dailysales database. services.sh gives the server and the account in the environment.
// Found rows, not changed ones, are what update.php answers.
$db = mysqli_init();
$db->real_connect(getenv('DB_HOST'), getenv('DB_USER'), getenv('DB_PASSWORD'), 'dailysales', 3306, null, MYSQLI_CLIENT_FOUND_ROWS);
