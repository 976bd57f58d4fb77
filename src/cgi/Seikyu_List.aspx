<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Seikyu_List" %>
