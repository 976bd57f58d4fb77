<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Gaiji_Import" %>
