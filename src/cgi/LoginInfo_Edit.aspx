<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.LoginInfo_Edit" %>
