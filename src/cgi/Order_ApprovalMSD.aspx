<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Order_ApprovalMSD" %>
