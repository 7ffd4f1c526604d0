<%@ Page Language="C#" AutoEventWireup="false" Inherits="getfolders" %>
