<?php
// Stand-in for the daily sales web service's insert.php: runs the posted INSERT (sSelect) and
// answers the new row's ID.
require 'db.php';
$db->query($_POST['sSelect']);
echo $db->insert_id;
