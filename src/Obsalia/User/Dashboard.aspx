<%@ Page %>
<%-- Placeholder for the member area of the larger program, where the Mail-In Lookup page sends a signed-in user. --%>
<html><head><title>Dashboard</title></head><body><h1>Dashboard</h1><p>You are signed in.</p></body></html>
