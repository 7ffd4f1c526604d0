<%@ Page Language="C#" AutoEventWireup="false" Inherits="getaccountsxml" %>
