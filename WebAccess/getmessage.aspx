<%@ Page Language="C#" AutoEventWireup="false" Inherits="getmessage" %>
