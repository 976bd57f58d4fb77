<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.MakeInputForm_Register" %>
