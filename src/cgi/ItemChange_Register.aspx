<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.ItemChange_Register" %>
