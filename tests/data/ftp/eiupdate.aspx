<%@ Page %>
<html><body>update package from the vendor's FTP server (test copy)</body></html>
