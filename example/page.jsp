<%@ taglib uri="bitld" prefix="bi" %>
<%@ page language="java" %>
<html><body>
<%-- a comment --%>
<div class="<%= style %>">text</div>
<bi:item name="x"/>
</body></html>
