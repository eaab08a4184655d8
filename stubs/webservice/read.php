<?php
// Stand-in for the daily sales web service's read.php: runs the posted SELECT (sSelect) and
// answers in the text form that modREST reads: the column names first, then each row; columns
// are joined by ^%^% and rows by ^^%^.
require 'db.php';
$result = $db->query($_POST['sSelect']);
$rows = [implode('^%^%', array_column($result->fetch_fields(), 'name'))];
while ($row = $result->fetch_row()) {
    $rows[] = implode('^%^%', $row);
}
echo implode('^^%^', $rows);
