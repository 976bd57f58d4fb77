<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Haiso_Search" %>
