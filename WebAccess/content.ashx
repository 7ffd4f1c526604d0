<%@ WebHandler Language="C#" Class="content" %>
