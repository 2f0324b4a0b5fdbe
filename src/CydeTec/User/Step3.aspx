<%@ Page %>
<%-- Placeholder for step 3 of the registration, which is not part of this code. --%>
<!DOCTYPE html>
<html><head><title>Step 3</title></head><body><h1>Step 3</h1></body></html>
