<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.ADM_Import" %>
