<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.RRK_Export" %>
