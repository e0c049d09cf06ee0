<%@ Page Language="VB" Inherits="tv_Default" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8"><title>TV series</title>
<link rel="stylesheet" href="node_modules/bootstrap/dist/css/bootstrap.min.css"></head>
<body>
<ul class="list-inline"><% getCat() %></ul>
<div class="container" id="tiles"><% writeBlocks() %></div>
<script src="node_modules/mixitup/dist/mixitup.min.js"></script>
<script>mixitup('#tiles')</script>
</body>
</html>
