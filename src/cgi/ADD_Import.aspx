<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.ADD_Import" %>
