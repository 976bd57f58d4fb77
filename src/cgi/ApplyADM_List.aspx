<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.ApplyADM_List" %>
