<%@ Page Language="C#" AutoEventWireup="false" Inherits="viewmessagecontent" %>
