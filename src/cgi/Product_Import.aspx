<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Product_Import" %>
