<%@ Page Language="C#" AutoEventWireup="false" Inherits="dropboxlogin" %>
