<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Edti_ListADM" %>
