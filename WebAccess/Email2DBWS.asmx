<%@ WebService Language="C#" Class="Email2DBWS" %>
