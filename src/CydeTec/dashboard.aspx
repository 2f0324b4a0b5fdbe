<%@ Page %>
<%-- Placeholder for the program's dashboard, which is not part of this code. --%>
<!DOCTYPE html>
<html><head><title>Dashboard</title></head><body><h1>Dashboard</h1></body></html>
