<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.SAPUser_Delete" %>
