<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Kigawari_Menu" %>
