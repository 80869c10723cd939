<%@ Application Inherits="Biz.Global_asax" Language="C#" %>
