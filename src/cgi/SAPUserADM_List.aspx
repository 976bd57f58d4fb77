<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.SAPUserADM_List" %>
