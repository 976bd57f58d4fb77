<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.ADMExp_Import" %>
