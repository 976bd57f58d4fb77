<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.PTM_List" %>
