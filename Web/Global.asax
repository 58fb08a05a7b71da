<%@ Application Inherits="Global_asax" Language="VB" %>
