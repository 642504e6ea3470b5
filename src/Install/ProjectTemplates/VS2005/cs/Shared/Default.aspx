<%@ Page Language="C#" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head>
    <title>ProjectTemplate</title>
</head>
<body>
    <h1>ProjectTemplate</h1>
    <p>This is the start page of the ProjectTemplate application.</p>
    <p>To open one of its pages first, choose it in GalvaVik Designer with Tools &gt; Configure Start Page.</p>
</body>
</html>
