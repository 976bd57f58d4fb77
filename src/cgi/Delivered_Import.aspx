<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Delivered_Import" %>
