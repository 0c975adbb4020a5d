<%@ Application Inherits="eiglobal" %>
