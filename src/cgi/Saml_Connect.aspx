<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Saml_Connect" %>
