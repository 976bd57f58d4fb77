<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.forget_Password" %>
