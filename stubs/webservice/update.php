<?php
// Stand-in for the daily sales web service's update.php: runs the posted UPDATE (sSelect) and
// answers the number of rows it matched.
require 'db.php';
$db->query($_POST['sSelect']);
echo $db->affected_rows;
