<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.AutoInsert_Register" %>
