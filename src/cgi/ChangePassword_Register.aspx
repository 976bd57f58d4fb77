<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.ChangePassword_Register" %>
