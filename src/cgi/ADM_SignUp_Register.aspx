<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.ADM_SignUp_Register" %>
