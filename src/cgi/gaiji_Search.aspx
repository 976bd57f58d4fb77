<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.gaiji_Search" %>
