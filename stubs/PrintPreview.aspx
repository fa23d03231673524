<!DOCTYPE html>
<!-- Stand-in of the record shell's PrintPreview.aspx (served as a static page): it shows the report, patient,
     consultation key and doctor that it was asked for in its query. -->
<html>
<head>
    <meta charset="utf-8" />
    <title>Print preview (stand-in)</title>
</head>
<body>
    <h3>Print preview</h3>
    <table id="tblRequest"></table>
    <script type="text/javascript">
        var query = new URLSearchParams(location.search);
        [['Report', 'Page'], ['Patient', 'PT_NO'], ['Consultation key', 'OPN_KEY'], ['Doctor', 'DoCode']].forEach(function (field) {
            var row = document.getElementById('tblRequest').insertRow();
            row.insertCell().textContent = field[0];
            row.insertCell().textContent = query.get(field[1]);
        });
    </script>
</body>
</html>
