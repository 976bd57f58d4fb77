<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Quotation_Import" %>
