<?php
// Stand-in for the daily sales web service's check.php: answers 2 once it reaches the database.
require 'db.php';
echo '2';
