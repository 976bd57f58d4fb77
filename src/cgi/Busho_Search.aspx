<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Busho_Search" %>
