<%@ Page Language="C#" %><% Session["Tracing"] = Request.QueryString["t"] ?? "True"; %>tracing <%= Session["Tracing"] %>
