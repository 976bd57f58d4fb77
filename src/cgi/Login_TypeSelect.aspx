<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Login_TypeSelect" %>
