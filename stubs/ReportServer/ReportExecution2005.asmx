<%-- A stand-in for the report server, which cannot be had here. --%>
<%@ WebService Class="ReportServer.ReportExecution2005" %>
